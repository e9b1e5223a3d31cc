''' <summary>
''' Shared staging area that builds in-memory tables as parallel arrays, where one index across a
''' group of arrays forms one record. Callers first fill a staging structure such as Ac or CustList,
''' or module-level values such as XBalance, XCardID and the sCrt names. They then call a Dt_
''' routine, which raises the caller's count, grows every array in the group when the count passes
''' capacity, and copies the staged values into that slot. Counts and capacities travel by
''' reference, so the caller owns them and must pass the same pair on every call for the arrays to
''' stay in step.
''' </summary>
Module DataTransfer

    Public AcServPerfCode(), AcFinPerfCode(), AcFinPosnCode(), AcCFlowCode(), AcRecPayCode(), AcResComCode() As String
    ''' <summary>
    ''' Each Tot/Max pair holds how many slots are filled and the highest index the arrays can take;
    ''' filled records start at index 1, so index 0 stays empty.
    ''' </summary>
    Public TotMapSub, MaxMapSub As Short
    Public MapFileAcCode() As String
    Public MapCodeSub, TotMapCodeSub, MaxMapCodeSub As Short
    Public AryMapCode(), AryMapCodeDescr() As String
    Public ReportSub, TotReportSub, MaxReportSub As Short
    Public ReportCode(), ReportDescr() As String
    Public ReportAmountThisYear(), ReportAmountLastYear() As Decimal
    Public ReportAcType() As String
    Public TotPaySub, MaxPaySub As Integer
    Public AryPaySrce(), AryPayDate(), AryPayAcCode() As String
    Public AryPayAmount() As Decimal
    Public TotRecSub, MaxRecSub As Integer
    Public AryRecSrce(), AryRecDate(), AryRecAcCode() As String
    Public AryRecAmount() As Decimal
    Public TotJnlSub, MaxJnlSub As Integer
    Public AryJnlUID(), AryJnlDate(), AryJnlRef(), AryJnlAcCode() As String
    Public AryJnlAmountThisYear(), AryJnlAmountLastYear() As Decimal
    Public AryJnlSource() As String
    Public AryJnlBankPosting() As Short
    Public AryJnlYear() As String

    Public TaxCodeUID(), TaxCodeCode(), TaxCodeDescr() As String
    Public TaxCodeRate() As Double

    Public AcUID() As String
    Public AcGUID() As Guid
    Public AcCode(), AcName(), AcDescr(), AcType(), AcSubType(), AcClassType() As String
    Public AcLevel() As Short
    Public AcParentID() As Integer
    Public AcParentCode(), AcGSTCode() As String
    Public AcOpBal() As Decimal

    Public CatgyGUID() As Guid
    Public CatgyUID(), CatgyCode(), CatgyName(), CatgyDescr() As String
    Public CatgyIsInactive() As String
    Public PersCardID() As Integer
    Public PersCardUID(), PersFirstName(), PersLastName(), PersName(), PersNotes() As String

    Public AryExchAcID() As Integer

    ''' <summary>
    ''' The ThisYear and LastYear totals run side by side, so that each report line can show both
    ''' periods.
    ''' </summary>
    Public TotalAccumulatedThisYear, TotalAccumulatedLastYear As Decimal
    Public TotalAmountThisYear, TotalAmountLastYear As Decimal

    Public TotalOPRevThisYear, TotalOPRevlastYear As Decimal
    Public TotalOPExpThisYear, TotalOPExplastYear As Decimal
    Public TotalInvRevThisYear, TotalInvRevlastYear As Decimal
    Public TotalInvExpThisYear, TotalInvExpLastYear As Decimal
    Public TotalCRAssetThisYear, TotalCRAssetLastYear As Decimal
    Public TotalNCAssetThisYear, TotalNCAssetLastYear As Decimal
    Public TotalCRLiabThisYear, TotalCRLiabLastYear As Decimal
    Public TotalNCLiabThisYear, TotalNCLiabLastYear As Decimal
    Public TotalEquityThisYear, TotalEquityLastYear As Decimal
    Public TotalReceiptsThisYear, TotalReceiptsLastYear As Decimal
    Public TotalPaymentsThisYear, TotalPaymentsLastYear As Decimal
    Public TotalCapitalReceiptsThisYear, TotalCapitalReceiptsLastYear As Decimal
    Public TotalCapitalPaymentsThisYear, TotalCapitalPaymentsLastYear As Decimal
    Public TotalCashBalanceThisYear, TotalCashBalanceLastYear As Decimal
    Public TotalMoneyOwedThisYear, TotalMoneyOwedLastYear As Decimal
    Public TotalExpenseThisYear, TotalExpenseLastYear As Decimal
    Public TotalRevenueThisYear, TotalRevenueLastYear As Decimal

    Public JobGUID() As Guid
    Public JobUID(), JobCode(), JobName(), JobDescr(), JobHeader() As String
    Public JobLevel() As Short
    Public JobStart(), JobFinish() As String
    Public JobContact(), JobManager() As String
    Public JobParentUID() As Integer
    Public JobParentCode() As String
    Public JobOpBal() As Decimal
    Public JobIsInactive() As String
    Public JobFlag(), JobType() As String
    Public JobIsActive() As Short

    Public LevelName() As String

    Public CustomListsCustomer, CustomListsSupplier, CustomListsItem As Short

    Public sItem As CLstItem

    ''' <summary>
    ''' Item wrapper for list controls: ToString returns Text, so a control that lists the object
    ''' shows the text while ItemID keeps the numeric key.
    ''' </summary>
    Public Class CLstItem
        Public Text As String
        Public ItemID As Integer

        Public Sub New()
            MyBase.New()
            Text = ""
            ItemID = 0
        End Sub

        ''' <summary>
        ''' The parameter ItemID hides the field of the same name, so the value is stored through
        ''' the ItemData property rather than by a bare assignment.
        ''' </summary>
        Public Sub New(ByVal DisplayText As String, ByVal ItemID As Integer)
            MyBase.New()
            Me.Text = DisplayText
            Me.ItemData = ItemID
        End Sub

        ''' <summary>
        ''' DisplayText and ItemData are aliases over the public fields Text and ItemID, so writing
        ''' through either one changes the same value.
        ''' </summary>
        Public Property DisplayText() As String
            Get
                Return Me.Text
            End Get
            Set(ByVal Value As String)
                Me.Text = Value
            End Set
        End Property
        Public Property ItemData() As Integer
            Get
                Return Me.ItemID
            End Get
            Set(ByVal Value As Integer)
                Me.ItemID = Value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' Staging record for one account; Dt_UpdateAccounts copies its fields into the Ac arrays, but
    ''' takes the GUID and opening balance from XCrtAcGuid and XBalance rather than from UID and
    ''' OpBal.
    ''' </summary>
    Public Structure AccountUserType
        Dim UID, Code, Descr, Name, Type, ClassType, SubType As String
        Dim Level As Short
        Dim ParentID As Integer
        Dim ParentCode, GSTCode As String
        Dim OpBal As Decimal
    End Structure
    Public Ac As AccountUserType
    ''' <summary>
    ''' Staging record for one custom list; Type is expected to be "Customer", "Supplier" or "Item".
    ''' </summary>
    Public Structure CustomListDefType
        Dim ID As Integer
        Dim UID, Text As String
        Dim Nbr As Short
        Dim Name, Type As String
    End Structure
    Public CustList As CustomListDefType
    Public Structure JobUserType
        Dim UID, Code, Name, Descr As String
        Dim Level As Short
        Dim StartDate, Contact, Manager As String
        Dim ParentUID, ParentCode As String
        Dim isHeader, isInactive As String
    End Structure
    Public Jb As JobUserType
    Public Structure TransactionUserType
        Dim TrDate, InvNbr As String
        Dim Ref As String
        Dim CardID As Long
        Dim CardUID As String
        Dim ItemID As Long
        Dim ItemUID As String
        Dim JobID As Long
        Dim JobUID As String
        Dim SalespersonID As Long
        Dim SalespersonUID As String
    End Structure
    Public Trn As TransactionUserType

    ''' <summary>
    ''' Appends the staged Ac record as the next account. A zero capacity means no arrays exist yet,
    ''' so they are first allocated from scratch.
    ''' </summary>
    Public Sub Dt_UpdateAccounts(ByRef TotAcSub As Short, ByRef MaxAcSub As Short)
        If MaxAcSub = 0 Then ResetAccountArrays(TotAcSub, MaxAcSub)

        ' The count is raised before the check, so with TotAcSub at 100 and MaxAcSub at 100 it
        ' becomes 101 and forces growth to 200.
        TotAcSub = TotAcSub + 1
        If TotAcSub > MaxAcSub Then
            MaxAcSub = MaxAcSub + 100
            ' Preserve keeps the records already stored while the upper bound rises; leaving out
            ' any array here would let its index fall behind the others.
            ReDim Preserve AcUID(MaxAcSub)
            ReDim Preserve AcGUID(MaxAcSub)
            ReDim Preserve AcCode(MaxAcSub)
            ReDim Preserve AcName(MaxAcSub)
            ReDim Preserve AcDescr(MaxAcSub)
            ReDim Preserve AcType(MaxAcSub)
            ReDim Preserve AcLevel(MaxAcSub)
            ReDim Preserve AcClassType(MaxAcSub)
            ReDim Preserve AcParentCode(MaxAcSub)
            ReDim Preserve AcGSTCode(MaxAcSub)
            ReDim Preserve AcOpBal(MaxAcSub)
        End If

        AcUID(TotAcSub) = Ac.UID
        ' The GUID and opening balance come from XCrtAcGuid and XBalance, so these must be set for
        ' this account before the call.
        AcGUID(TotAcSub) = XCrtAcGuid
        AcCode(TotAcSub) = Ac.Code
        AcName(TotAcSub) = Ac.Name
        AcDescr(TotAcSub) = Ac.Descr
        AcType(TotAcSub) = Ac.Type
        AcLevel(TotAcSub) = Ac.Level
        AcClassType(TotAcSub) = Ac.ClassType
        AcParentCode(TotAcSub) = Ac.ParentCode
        AcGSTCode(TotAcSub) = Ac.GSTCode
        AcOpBal(TotAcSub) = XBalance
    End Sub
    ''' <summary>
    ''' Plain ReDim without Preserve discards any earlier contents. It raises the capacity from 0 to
    ''' 100, giving slots 0 to 100, and leaves the count as it was.
    ''' </summary>
    Private Sub ResetAccountArrays(ByRef TotAcSub As Short, ByRef MaxAcSub As Short)
        MaxAcSub = MaxAcSub + 100
        ReDim AcUID(MaxAcSub)
        ReDim AcGUID(MaxAcSub)
        ReDim AcCode(MaxAcSub)
        ReDim AcName(MaxAcSub)
        ReDim AcDescr(MaxAcSub)
        ReDim AcType(MaxAcSub)
        ReDim AcLevel(MaxAcSub)
        ReDim AcClassType(MaxAcSub)
        ReDim AcParentCode(MaxAcSub)
        ReDim AcGSTCode(MaxAcSub)
        ReDim AcOpBal(MaxAcSub)
    End Sub
    ''' <summary>
    ''' Appends the staged CustList record. Growth here is in steps of 50, and there is no separate
    ''' first allocation: when the arrays are still Nothing, ReDim Preserve simply creates them.
    ''' </summary>
    Public Sub Dt_Update_ODBC_CustomLists(ByRef XList1ID As Integer, ByRef iNbr As Short, ByRef sCrtName As String, ByRef TotListSub As Short, ByRef MaxListSub As Short)
        TotListSub = TotListSub + 1
        If TotListSub > MaxListSub Then
            MaxListSub = MaxListSub + 50
            ReDim Preserve CustomListID(MaxListSub)
            ReDim Preserve CustomListText(MaxListSub)
            ReDim Preserve CustomListNbr(MaxListSub)
            ReDim Preserve CustomListName(MaxListSub)
            ReDim Preserve CustomListType(MaxListSub)
        End If

        CustomListID(TotListSub) = CustList.ID
        CustomListText(TotListSub) = CustList.Text
        CustomListNbr(TotListSub) = CustList.Nbr
        CustomListName(TotListSub) = CustList.Name
        ' The full type name is turned into a one-letter code, and the matching per-type counter
        ' goes up. For any other Type the code slot is left untouched and no counter changes.
        If CustList.Type = "Customer" Then
            CustomListType(TotListSub) = "C"
            CustomListsCustomer = CustomListsCustomer + 1
        ElseIf CustList.Type = "Supplier" Then
            CustomListType(TotListSub) = "S"
            CustomListsSupplier = CustomListsSupplier + 1
        ElseIf CustList.Type = "Item" Then
            CustomListType(TotListSub) = "I"
            CustomListsItem = CustomListsItem + 1
        End If
        ' A zero SelectedList means nothing has been chosen yet, so the Nbr of the first list
        ' added becomes the default selection; later calls leave it alone.
        If SelectedList = 0 Then SelectedList = CustomListNbr(TotListSub)

    End Sub
    ''' <summary>
    ''' Appends one personal card, growing the arrays by 100 as needed. Like the custom lists, there
    ''' is no first-allocation step, so a first call with capacity 0 grows straight to 100.
    ''' </summary>
    Public Sub Dt_UpdatePersonalCards(ByRef TotPersSub As Short, ByRef MaxPersSub As Short)
        TotPersSub = TotPersSub + 1
        If TotPersSub > MaxPersSub Then
            MaxPersSub = MaxPersSub + 100
            ReDim Preserve PersCardID(MaxPersSub)
            ReDim Preserve PersCardUID(MaxPersSub)
            ReDim Preserve PersFirstName(MaxPersSub)
            ReDim Preserve PersLastName(MaxPersSub)
            ReDim Preserve PersName(MaxPersSub)
            ReDim Preserve PersNotes(MaxPersSub)
        End If

        ' All six values come from module-level variables rather than a staging structure, so each
        ' of them must hold the current card before the call.
        PersCardID(TotPersSub) = XCardID
        PersCardUID(TotPersSub) = sCrtUID
        PersFirstName(TotPersSub) = sCrtFirstName
        PersLastName(TotPersSub) = sCrtLastName
        PersName(TotPersSub) = sCrtName
        PersNotes(TotPersSub) = sCrtNotes
    End Sub
End Module
