' Registration form that derives a six-character lock number from the volume serial of drive C. It
' checks a typed or stored registration key against that lock and sets RegOkay, RunMode, UserKey
' and UserName from the result. A check starts in CmdCheckReg_Click or LoadDetails and goes into
' Register. Register splits off the file-count group, reads the licence type and purchase date
' from the last group, rebuilds the expected key with MakeNFPKey and compares it with the key
' given. Working values pass between methods through fields and shared variables such as sX, sTxt,
' N and sKeyNbr rather than through parameters, so CreateLock must set sLockNbr before MakeNFPKey
' runs, and the order of calls inside Register matters.
Partial Public Class RegNbr

    'It is the NFP Version of the registration form.

    Public Shared MakeBrivodexKey As Boolean
    ''' <summary>
    ''' Used as a flag. The tests use Not on this Short, and Not is bitwise, so CreateLock is
    ''' skipped only when it holds -1 (True); 1 or any other non-zero value still lets it run.
    ''' </summary>
    Public Shared LockTest As Short

	''' <summary>
	''' Holds the whole key, including its trailing file-count group. Register copies TestKey here
	''' before trimming TestKey, and the click and load paths copy it back into UserKey so the full
	''' key stays on screen.
	''' </summary>
	Public StartKey As String         'Incoming key from Setup
	''' <summary>
	''' The key under test. Register cuts its last hyphen group off, and on a match it is replaced
	''' by the rebuilt key.
	''' </summary>
	Public Shared TestKey As String

    Private AmountPayable As Decimal
    ''' <summary>
    ''' Merged hex text of purchase date and key digits built by AddExpiryDate; it becomes the tail
    ''' of the rebuilt key after the type letter.
    ''' </summary>
    Private AnnualExpiryDate As String
    Private AnnualSub As Short
    Private CallingFrom As String
    Private GettingKeyFor As String
    Private IncludeDateInLicence As Short
    Private MonthlySub As Short
    Private NbrFilesText As String
    ''' <summary>
    ''' Position just past the licence-type letter that follows the last hyphen, or 0 when the key
    ''' has no hyphen; set by FindLastGroupPosn.
    ''' </summary>
    Private LastGroupPosn As Short
    ''' <summary>
    ''' Payment state copied in by GotResultsOfLicenseCheck, or set to 1 by ValidateKey; Register
    ''' acts on 0, 1 and 9 for annual and monthly keys.
    ''' </summary>
    Private LicenceStatus As Short
    Private LicenceType As String
    Private NbrHyphens As Short
    ''' <summary>
    ''' yyyymm text decoded from an annual key by ExtractPurchaseDate, or empty when invalid;
    ''' AddExpiryDate, TestExpiry and DisplayExpiryDate read it.
    ''' </summary>
    Private PurchaseDate As String
    Private PurchaseDateValid As Boolean
    Private KeyError As Short
    Private KeyVal As Long
    Private sHexKey As String
    Private sHexDate As String
    Private iVal As Short
    Private iNbr3 As Short
    Private Posn As Short
    Private sCheckLock As String
    Private sCrc As String
    Private sExpiryMonth As String
    Private sGreeting As String
    Private sLockNbr As String
    Private sNbr1 As String
    Private sNbr2 As String
    Private sNbr3 As String
    Private sSeries As String
    Private RptPosn As Short

	Private Sub CmdCheckReg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdValidate.Click
		'sCheckLock is the expected registration string for a
		'supplied / given lock

		TestKey = RTrim(UCase(TxtKeyBox.Text))      'This is the given reg

		'StartKey is to pass into TestKey
		StartKey = TestKey

		' ValidateKey is Async but contains no Await, so it runs to completion here and RegOkay is
		' already set when it is tested below.
		ValidateKey()

		If RegOkay Then
			TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF00)
			TxtOwner.Enabled = True
			TxtOwner.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
			TxtOwner.Text = UserName
		Else
			KeyNotValid()
		End If

		' Runs on both branches; Register set StartKey to the key as typed, so UserKey holds that
		' text even after KeyNotValid cleared it.
		UserKey = StartKey         'from the Top of form

	End Sub

	Private Sub CmdOkay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOkay.Click
		sX = UserKey
		UserName = TxtOwner.Text
		RegisteredToName = UserName

		' The owner name is stored first, then validation runs through the Check button's own
		' handler so both buttons share one path; the form closes only if that leaves RegOkay set.
		cmdValidate.PerformClick()

		If (RegOkay) Then
			Me.Close()
		End If
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		Me.Close()

	End Sub

	''' <summary>
	''' Puts the form and the shared state into the unregistered demo state: UserKey is cleared,
	''' RegOkay is set to 0 and the not-valid texts are shown.
	''' </summary>
	Private Sub KeyNotValid()

		RunMode = "Demo"

		LblValid.Text = "The key is not valid"
		TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&H8080FF)

		LblReg.Text = "UNREGISTERED !"
		TxtOwner.Text = "Unregistered"
		UserName = TxtOwner.Text

		UserKey = ""
		RegOkay = 0

	End Sub

	Private Sub RegNbr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' The stored key goes into StartKey before LoadDetails, because Register and the valid-key
		' branch copy StartKey back into UserKey and the key box.
		StartKey = UserKey

		LoadDetails()

	End Sub

	Public Sub LoadDetails()
		Dim Version As String

		If Not LockTest Then
			CreateLock(UserLockNbr)
		End If

		'Extract Version
		sX = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Build & My.Application.Info.Version.Revision
		VersionNbr.Text = sX

		' and date
		Version = FixPath(My.Application.Info.DirectoryPath) & "CharityReports.exe"
		' FileDateTime gives the executable's last-modified time; only the first ten characters of
		' its text are shown.
		sX = FileDateTime(Version)
		VersionDate.Text = Strings.Left(sX, 10)

		Label2.Text = UserLockNbr

		LblValid.Text = ""
		TxtOwner.Text = UserName

		If UserKey <> "" Then
			''There is a previous key so try it

			TestKey = UserKey

			' Calls Register directly rather than ValidateKey, so LicenceStatus is not set to 1
			' here and keeps the value it already holds.
			Register()

			If RegOkay Then

				' PreReg keys lock the key box and the Check button but leave the owner name
				' editable.
				If RunMode = "PreReg" Then
					''A pre-registered key - don't allow it to be altered
					CmdOkay.Enabled = True
					cmdValidate.Enabled = False
					Label3.Enabled = False
					TxtKeyBox.Enabled = False
					TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
					LblReg.Text = "Pre-Registered to"

					TxtOwner.Enabled = True
					TxtOwner.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
					TxtOwner.Text = UserName

				Else
					''A real registration - allow it to be edited.
					UserKey = StartKey
					TxtKeyBox.Text = UserKey

					TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF00)

					TxtOwner.Enabled = True
					TxtOwner.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
					TxtOwner.Text = UserName
					LblReg.Text = "Registered to"
					' A blank or placeholder owner is replaced with the prompt text, which
					' TxtOwner_GotFocus clears when the user enters the box.
					If TxtOwner.Text = "" Or TxtOwner.Text = "Unregistered" Then
						TxtOwner.Text = "Enter your Company name here"
						UserName = TxtOwner.Text
					End If
				End If

			Else
				KeyNotValid()

			End If

		End If

	End Sub

    Private Sub KeyBox_KeyPress(ByRef KeyAscii As Short)
        Dim validinput As Short

        Dim valid1, valid2, valid3 As Boolean : validinput = 0
    End Sub

    ''' <summary>
    ''' Overload that takes the key by reference and appends the last decimal digit of iVal to it,
    ''' so 84 adds 4.
    ''' </summary>
    Private Sub AddCharToKey(ByRef sKeyNbr As String)

        'Only the last digit of iVal is added
        sX = LTrim(Str(iVal))
        L = Len(sX)
        If Len(sX) > 1 Then
            sX = Mid(sX, L, 1)
        Else
            sX = sX
        End If

        sKeyNbr = sKeyNbr & sX
    End Sub

    ''' <summary>
    ''' Working key text for MakeNFPKey. The parameterless AddCharToKey appends to it and
    ''' AddExpiryDate reads its first three digits, so it has to live at class level.
    ''' </summary>
    Dim sKeyNbr As String           'NOT local to routine

    ''' <summary>
    ''' Rebuilds the expected key for the lock in sLockNbr and stores it in sRegKey for Register to
    ''' compare. Six digits come from pairs of lock digits, each reduced to its last digit. That
    ''' six-digit number is multiplied by 274 and its digits are scrambled, then the type letter and
    ''' the date tail are appended.
    ''' </summary>
    Private Sub MakeNFPKey()

        sKeyNbr = ""

        ''Position 4 & 3 of lock
        sNbr1 = Mid(sLockNbr, 4, 1)
        sNbr2 = Mid(sLockNbr, 3, 1)

        iNbr3 = 0

        ' For lock 123456 the six steps give 4*3*9=108 → 8, 5+2*3=11 → 1, 2*6*7=84 → 4, 1*5*8=40 →
        ' 0, 3*4*5=60 → 0 and 6+1*3=9 → 9, so sKeyNbr becomes 814009. A lock shorter than six
        ' characters makes Mid return empty text, which Val reads as 0.
        iVal = CShort(Val(sNbr1) * Val(sNbr2) * 9)
        AddCharToKey()

        ''Position 5 & 2 of lock
        sNbr1 = Mid(sLockNbr, 5, 1)
        sNbr2 = Mid(sLockNbr, 2, 1)
        iVal = CShort(Val(sNbr1) + (Val(sNbr2) * 3))
        AddCharToKey()

        ''Position 2 & 6 of lock
        sNbr1 = Mid(sLockNbr, 2, 1)
        sNbr2 = Mid(sLockNbr, 6, 1)
        iVal = CShort(Val(sNbr1) * Val(sNbr2) * 7)
        AddCharToKey()

        ''Position 1 & 5 of lock
        sNbr1 = Mid(sLockNbr, 1, 1)
        sNbr2 = Mid(sLockNbr, 5, 1)
        iVal = CShort(Val(sNbr1) * Val(sNbr2) * 8)
        AddCharToKey()

        ''Position 3 & 4 of lock
        sNbr1 = Mid(sLockNbr, 3, 1)
        sNbr2 = Mid(sLockNbr, 4, 1)
        iVal = CShort(Val(sNbr1) * Val(sNbr2) * 5)
        AddCharToKey()

        ''Position 6 & 1 of lock
        sNbr1 = Mid(sLockNbr, 6, 1)
        sNbr2 = Mid(sLockNbr, 1, 1)
        iVal = CShort(Val(sNbr1) + (Val(sNbr2) * 3))
        AddCharToKey()

        ' Set true here whatever Register chose, so AddExpiryDate runs and the key takes the
        ' annual 'A' form below on every call.
        IncludeDateInLicence = -1 'True - Licence includes an expiry date

        If (IncludeDateInLicence) Then
            GettingKeyFor = "NFP"
            AddExpiryDate()
        End If

        KeyVal = CLng(Val(sKeyNbr))

        N = 274
        ' Continuing the example, 814009*274 = 223038466, which has nine digits, so no padding is
        ' appended.
        sTxt = LTrim(Str(KeyVal * N))

        If Len(sTxt) < 9 Then sTxt = sTxt & "656724"

        sKeyNbr = ""
        Posn = 0

' Each digit of sTxt, read left to right, names a position in sTxt whose character is appended;
' zeros are skipped, and reading stops once six characters are collected. For 223038466 the digits
' 2, 2, 3, 0, 3, 8, 4 pick 2, 2, 3, skip, 3, 6, 0, giving 223360.
Top:
        Posn = Posn + 1
        N = Val(Mid$(sTxt, Posn, 1))
        If N > 0 Then sKeyNbr = sKeyNbr & Mid$(sTxt, N, 1)
        If Len(sKeyNbr) < 6 Then GoTo Top

        If IncludeDateInLicence Then
            sX = "A"
            sCrc = AnnualExpiryDate
        Else
            ' Monthly form: the tail is the years left until 2200 followed by the current month
            ' plus 24, so month 3 is written as 27. Register subtracts 24 and accepts only 1 to
            ' 12. The date text is read in dd/MM/yyyy positions.
            If LicenceType = "M" Then
                sX = "M"
                sX1 = Strings.Left(CStr(Today), 10)
                YY = CShort(Val(Mid(sX1, 7, 4)))

                N = 2200 - YY 'Number of years from today's year to 2200
                MM = CShort(Val(Mid(sX1, 4, 2)))

                ''Add 2 years worth of months to current month of today
                MM = MM + 24
                sCrc = N & MM
            Else
                sX = "P"
                sCrc = AnnualExpiryDate
            End If
        End If

        ' With the example lock the result is CR-223360-A followed by AnnualExpiryDate. Register
        ' compares this with the given key after removing its file-count group.
        sKeyNbr = "CR-" & sKeyNbr & "-" & sX & sCrc

        sRegKey = sKeyNbr

    End Sub

    ''' <summary>
    ''' Appends the last decimal digit of iVal to sKeyNbr: 108 adds 8, and a single digit such as 9
    ''' is added as it is.
    ''' </summary>
    Private Sub AddCharToKey()
        sX = LTrim(Str(iVal))
        If Len(sX) > 1 Then
            sX = Strings.Right(sX, 1)
        Else
            sX = sX
        End If

        sKeyNbr = sKeyNbr & sX
    End Sub

    ''' <summary>
    ''' Builds AnnualExpiryDate by interleaving the hex of PurchaseDate with the hex of the key's
    ''' first three digits. The SK branch first mixes PurchaseDate into sKeyNbr; MakeNFPKey sets
    ''' GettingKeyFor to NFP, so on that path sKeyNbr is used unchanged.
    ''' </summary>
    Private Sub AddExpiryDate()

        If GettingKeyFor = "SK" Then
            KeyVal = CLng(Val(sKeyNbr) + Val(PurchaseDate))
            sTxt = CStr(KeyVal)

            If Len(sTxt) < 9 Then sTxt = sTxt & "872394"

            sKeyNbr = ""
            Posn = 0

Top:
            Posn = Posn + 1
            N = Val(Mid(sTxt, Posn, 1))
            If N > 0 Then sKeyNbr = sKeyNbr & Mid(sTxt, N, 1)
            If Len(sKeyNbr) < 6 Then GoTo Top
        End If

        ' Hex of the first three key digits, padded to four characters with key digits: for key
        ' 814009, 814 is 32E, and the first digit 8 makes it 32E8.
        sHexKey = Hex(CInt(Strings.Left(sKeyNbr, 3)))
        N = 0
        Do While Len(sHexKey) < 4
            N = N + 1
            sHexKey = sHexKey & Mid$(sKeyNbr, N, 1)
        Loop

        sXDate = PurchaseDate
        If sXDate = "" Then
            N = MsgBox("Please enter a date", 0, "")
            KeyError = True

        Else

            ' Hex text of the numeric PurchaseDate; if it is shorter than five characters it is
            ' padded with key digits until it has five.
            sHexDate = Hex(CInt(sXDate))
            N = 0

            Do While Len(sHexDate) < 5
                N = N + 1
                sHexDate = sHexDate & Mid(sKeyNbr, N, 1)
            Loop

            ''Create a merged hex value
            sX1 = Mid(sHexDate, 1, 2) & Mid(sHexKey, 1, 2) & Mid(sHexDate, 3) & Mid(sHexKey, 3)

            ' The merged text is two date hex digits, two key hex digits, the remaining date hex
            ' digits and then the remaining key hex digits. With key hex 32E8 that is D1 D2 3 2 D3
            ' D4 D5 E 8. ExtractPurchaseDate reverses this by taking characters 1-2 and 5-7.
            AnnualExpiryDate = sX1

            sX = Strings.Left(sX1, 2) & Mid(sX1, 5, 3)
            L = Val("&H" & sX)

        End If

    End Sub

    ''' <summary>
    ''' Validates TestKey. It must have exactly three hyphens, its last group encodes the file
    ''' limit, and the rest must equal the key MakeNFPKey rebuilds for this machine's lock. The
    ''' outcome is left in RegOkay, RunMode, UserKey and the labels, with a message box for each
    ''' failure.
    ''' </summary>
    Private Sub Register()

        StartKey = TestKey
        N = 0

        sTxt = TestKey 'That given or taken from previous registration!

        For I = 1 To Len(sTxt)
            If Mid(sTxt, I, 1) = "-" Then N = N + 1 ' - No of groups in key
        Next

        If N = 3 Then
            Okay = True
            For I = Len(sTxt) To 1 Step -1

                sX = Mid(sTxt, I, 1)
                If sX = "-" Then

                    NbrFilesText = Mid(sTxt, I + 1)

                    ' Extract Nbr of Files allowed in Company
                    sX1 = Mid(NbrFilesText, 1, 1) & Mid(NbrFilesText, 3)
                    ' The last group's first character and its characters from the third on are
                    ' read as hex, skipping the second. The value must exceed 256, and 256 is
                    ' taken off to give MaxNbrfiles: 1Z04 reads as hex 104, which is 260, so four
                    ' files are allowed.
                    MaxNbrfiles = CShort(Val("&H" & sX1))

                    If MaxNbrfiles > 256 Then
                        MaxNbrfiles = MaxNbrfiles - 256
                        LblNbrFiles.Text = CStr(MaxNbrfiles)
                    Else
                        Okay = False
                    End If

                    ' The file-count group and its hyphen are removed, leaving a key with two
                    ' hyphens for the later checks and for the comparison.
                    TestKey = Mid(sTxt, 1, I - 1)
                    Exit For

                End If

            Next

        Else
            Okay = False

        End If

        If Not Okay Then

            N = MsgBox("Invalid Registration key entered, please try again", 0)
            RegOkay = 0

        Else

            ' The greeting comes from the short time text. Any AM time gives morning. Otherwise
            ' the zero-padded hour is joined to the rest and read as a number: 7:30 PM gives 0730
            ' PM, read as 730, evening; 3:15 PM gives 315, afternoon; 12:05 PM gives 1205,
            ' afternoon.
            sX = UCase(Now.ToShortTimeString)
            If sX.Contains("AM") Then
                sGreeting = "Good Morning"
            Else
                N = InStr(sX, ":")
                sX1 = Strings.Left(sX, N - 1)
                If Len(sX1) = 1 Then sX1 = "0" & sX1
                sX2 = Mid(sX, N + 1)
                sX3 = sX1 & sX2
                N = CInt(Val(sX3))
                If N >= 700 And N <= 1200 Then
                    sGreeting = "Good evening"
                Else
                    sGreeting = "Good afternoon"
                End If
            End If

            ' PreReg keys are accepted on the hyphen count and the file-count check alone.
            If RunMode = "PreReg" Then

                RegOkay = True

            Else

                GettingKeyFor = "NFP"

                ' Keeps the key as given for the comparison with sRegKey below, since TestKey is
                ' overwritten on a match.
                Dim FrozenKey As String : FrozenKey = TestKey
                RegOkay = False

                'Do this just to make sure these are correct for TestKey.
                If Not LockTest Then
                    CreateLock(UserLockNbr)
                End If

                PurchaseDateValid = False

                ' Sets LastGroupPosn, LicenceType and NbrHyphens from the trimmed key. A key with
                ' no hyphen, or with other than two or three hyphens, is refused.
                FindLastGroupPosn(TestKey)

                Okay = True
                If LastGroupPosn = 0 Then Okay = False
                If NbrHyphens <> 2 And NbrHyphens <> 3 Then Okay = False

                If Okay Then

                    If LicenceType = "A" Then
                        'Purchase Date extraction
                        sX = TestKey
                        ' Both arguments are ByRef, so sX ends up holding the five hex characters
                        ' of the date and PurchaseDate receives the decoded value, or empty text
                        ' when it is not a valid date.
                        ExtractPurchaseDate(sX, PurchaseDate)
                    End If

                    If LicenceType = "A" And PurchaseDateValid = False Then Okay = False

                    If LicenceType = "P" Then Okay = True

                    ' Monthly keys carry the month plus 24 in their last two characters, so 25 to
                    ' 36 pass and anything else is refused.
                    If LicenceType = "M" Then
                        sTxt = Mid$(TestKey, LastGroupPosn)
                        MM = CShort(Val(Strings.Right(sTxt, 2)) - 24)

                        If MM >= 1 And MM <= 12 Then
                            Okay = True
                        Else
                            Okay = False
                        End If

                    End If

                End If

                ''Check valid registration for Lock nbr.
                If Not Okay Then
                    N = MsgBox("Invalid key entered, please try again", 0)
                Else

                    If PurchaseDateValid Then
                        IncludeDateInLicence = True
                    Else
                        IncludeDateInLicence = False
                    End If

                    ' Rebuilds the expected key from this machine's lock and PurchaseDate; the
                    ' match below is what ties the key to the lock.
                    MakeNFPKey()
                    LblReg.Text = "Registered to"

                    If TxtOwner.Text = "" Or TxtOwner.Text = "Unregistered" Then
                        TxtOwner.Text = "Enter your Company name here"
                        TxtOwner.Text = UserName
                    End If

                    LblRegistered.Text = ""
                    LblExpires.Text = ""

                    ' Only an exact match with the rebuilt key registers the program; what happens
                    ' next depends on LicenceType and LicenceStatus.
                    If FrozenKey = sRegKey Then
                        UserKey = sRegKey
                        TestKey = sRegKey
                        RegOkay = True
                        RunMode = "Reg"

                        ' Status 0 is treated as unpaid for both annual and monthly keys. A
                        ' message is shown, RunMode becomes Demo and the routine returns early,
                        ' skipping the UserKey reset at the end.
                        If LicenceType = "A" And LicenceStatus = 0 Then

                            RegOkay = False
                            sTxt = sGreeting & vbCrLf
                            sTxt = sTxt & "It appears that your Annual Subscription of $" & AmountPayable & " has not been paid." & vbCrLf & vbCrLf
                            sTxt = sTxt & "  - Please contact 'support@vendor.example' once payment has been made." & vbCrLf & vbCrLf
                            sTxt = sTxt & "  - Please quote your Lock Number " & UserLockNbr & vbCrLf & vbCrLf
                            sTxt = sTxt & "Until payment is made report content will be limited."
                            N = MsgBox(sTxt, 1, "Monthly Subscription")

                            RunMode = "Demo"
                            Exit Sub

                        ElseIf LicenceType = "A" And (LicenceStatus = 1 Or LicenceStatus = 9) Then

                            ' TestExpiry sets LicenceExpired and may change RunMode and UserName.
                            ' It also puts sGreeting at the head of its message, so it must run
                            ' after the greeting is chosen above.
                            TestExpiry()

                            If Not LicenceExpired Then

                                UserKey = TestKey
                                RegOkay = True

                                If My.Forms.DataSource.TryAgain = 0 Then
                                    RunMode = "Reg"
                                End If

                                LblValid.Text = "You have a valid Annual key. "
                                TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF00)
                                DisplayExpiryDate()
                            Else
                                UserKey = TestKey
                                If CallingFrom <> "START" Then
                                    LblRegistered.Text = "Your licence has expired"
                                End If

                            End If

                        ElseIf LicenceType = "M" Then

                            If LicenceStatus = 0 Then
                                sTxt = sGreeting & vbCrLf
                                sTxt = sTxt & "It appears that your Monthly Subscription of $" & AmountPayable & " has not been paid." & vbCrLf & vbCrLf
                                sTxt = sTxt & "  - Please contact 'support@vendor.example' once payment has been made." & vbCrLf & vbCrLf
                                sTxt = sTxt & "  - Please quote your Lock Number " & UserLockNbr & vbCrLf & vbCrLf
                                sTxt = sTxt & "Until payment is made report content will be limited."
                                N = MsgBox(sTxt, 1, "Monthly Subscription")

                                RegOkay = 0
                                RunMode = "Demo"
                                Exit Sub


                            ElseIf LicenceStatus = 9 Then

                                ' Status 9 on a monthly key shows a waiting message but still sets
                                ' RegOkay, while RunMode stays Demo.
                                sTxt = sGreeting & vbCrLf & vbCrLf
                                sTxt = sTxt & "We are waiting for your Monthly Subscription to be set up and paid." & vbCrLf & vbCrLf
                                sTxt = sTxt & "  - Please contact 'support@vendor.example' once payment has been made." & vbCrLf & vbCrLf
                                sTxt = sTxt & "  - Please quote your Lock Number " & UserLockNbr & vbCrLf & vbCrLf
                                sTxt = sTxt & "Until payment is made report content will be limited."
                                N = MsgBox(sTxt, 1, "Monthly Subscription")

                                LblValid.Text = "You have a valid Monthly Key."
                                TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF00)
                                RegOkay = True
                                RunMode = "Demo"
                                Exit Sub


                            ElseIf LicenceStatus = 1 Then

                                LblValid.Text = "You have a valid Monthly Subscription."
                                TxtKeyBox.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF00)
                                RegOkay = True
                                RunMode = "Reg"

                            End If

                        Else

                            ' Any other licence type, such as P or X, ends here with the lock
                            ' message and RunMode set to Demo.
                            N = MsgBox("This Registration Key is not valid for the Lock number", 0, "Invalid Key")
                            RunMode = "Demo"

                        End If

                    Else

                        N = MsgBox("This Registration Key is not valid for the Lock number", 0, "Invalid Key")
                        RunMode = "Demo"

                    End If

                    ' StartKey still holds the key including its file-count group.
                    UserKey = StartKey ''Make it show on the screen form
                    N = MaxNbrfiles

                End If       ''Lock Test

            End If  ''PreReg

        End If

    End Sub

    ''' <summary>
    ''' Shows the purchase month and year, plus a valid-to date one year later on the day MthDays
    ''' gives for that month; PurchaseDate must be yyyymm text, and empty text clears both labels.
    ''' </summary>
    Private Sub DisplayExpiryDate()

        If PurchaseDate <> "" Then
            MM = CShort(Val(Mid(PurchaseDate, 5, 2)))
            YY = CShort(Val(Mid(PurchaseDate, 1, 4)))
            Dim sRegistered As String = "Registered: " & Mths(MM) & " " & YY & "  "

            DD = MthDays(MM)
            YY = CShort(YY + 1)

            sX = DD & " " & Months(MM) & " " & YY

            LblRegistered.Text = sRegistered
            LblExpires.Text = "Valid to: " & sX

        Else

            LblRegistered.Text = ""
            LblExpires.Text = ""

        End If
    End Sub

    Private Sub FindLastGroupPosn(ByRef sX As String)

        ''Position after the last hyphen, skipping the licence type letter
        ''['A' (Annual), 'M' (Monthly), 'P' Project box], or 0 if no hyphen.

        LastGroupPosn = 0

        For I = Len(sX) To 1 Step -1
            If Mid(sX, I, 1) = "-" Then
                LastGroupPosn = CShort(I + 1) ' - Found the LAST group divider
                Exit For
            End If
        Next

        ' The letter checks run in order A, M, P, each on the character at the current position,
        ' so a group that begins AM is read as type M with both letters skipped, and no letter
        ' gives type X. For CR-223360-A followed by hex, the last hyphen is the tenth character,
        ' so LastGroupPosn becomes 12 and the type is A.
        If LastGroupPosn > 0 Then
            LicenceType = ""
            If Mid(sX, LastGroupPosn, 1) = "A" Then
                LastGroupPosn = LastGroupPosn + 1
                LicenceType = "A"
            End If

            If Mid(sX, LastGroupPosn, 1) = "M" Then
                LastGroupPosn = LastGroupPosn + 1
                LicenceType = "M"
            End If

            If Mid(sX, LastGroupPosn, 1) = "P" Then
                LastGroupPosn = LastGroupPosn + 1
                LicenceType = "P"
            End If

            If LicenceType = "" Then LicenceType = "X"

        Else
            'Unnecessary
        End If

        ''Count the groups
        NbrHyphens = 0
        For I = 1 To Len(sX)
            If Mid(sX, I, 1) = "-" Then NbrHyphens = CShort(NbrHyphens + 1)
        Next

    End Sub

    ''' <summary>
    ''' Reverses the merge done in AddExpiryDate: characters 1-2 and 5-7 of the last group, after
    ''' the type letter, are read as hex and turned into decimal text. The result is kept only when
    ''' its first two digits are 20 and its digits from the fifth on give a month from 1 to 12;
    ''' otherwise PurchaseDate is emptied and marked invalid.
    ''' </summary>
    Private Sub ExtractPurchaseDate(ByRef sX As String, ByRef PurchaseDate As String)

        FindLastGroupPosn(sX)
        sX1 = Mid(sX, LastGroupPosn)
        sX = Mid(sX1, 1, 2) & Mid(sX1, 5, 3)
        L = CInt(Val("&H" & sX))
        PurchaseDate = CStr(L)
        sX1 = Mid(PurchaseDate, 1, 2)
        sX2 = Mid(PurchaseDate, 5)

        If Val(sX1) <> 20 Or Val(sX2) < 1 Or Val(sX2) > 12 Then
            PurchaseDate = ""
            PurchaseDateValid = False
        Else
            PurchaseDateValid = True
            MM = CShort(Val(Mid(PurchaseDate, 5, 2)))
            sExpiryMonth = Months(MM) & " " & Strings.Left(PurchaseDate, 4)
        End If

    End Sub

    ''' <summary>
    ''' Builds the six-character lock from the drive C volume serial and stores it both in the ByRef
    ''' argument and in sLockNbr, which MakeNFPKey reads. The serial's digits are repeated to at
    ''' least nine, cut to nine, doubled and cut to nine again, then six digits are picked in a
    ''' fixed order.
    ''' </summary>
    Public Sub CreateLock(ByRef UserLockNbr As Object)

        Dim Offset As Short
        Dim Lock1x As Integer
        Dim Lock1y As Integer

        Dim volumeName As String : volumeName = New String(vbNullChar, 255)
        Dim fileSystemName As String : fileSystemName = New String(vbNullChar, 255)
        Dim drivePath As String : drivePath = "C:\\"
        Dim maxComponentLength As Integer = 255
        Dim fileSystemFlags As Integer = 0
        Dim serialNumber As Integer = 0

        ' Where kernel32 cannot be loaded the call fails as it can on Windows, and the serial stays 0.
        Try
            GetVolumeInformation(drivePath, volumeName, maxComponentLength, serialNumber, fileSystemFlags, 0, fileSystemName, 255)
        Catch ex As DllNotFoundException
        End Try

        ' Keeps the text before the first null character of each buffer.
        volumeName = Strings.Left(volumeName, InStr(1, volumeName, vbNullChar) - 1)
        fileSystemName = Strings.Left(fileSystemName, InStr(1, fileSystemName, vbNullChar) - 1)

        ' Example: serial 12345 repeats to 1234512345 and is cut to 123451234. Doubled, that is
        ' 246902468, which exceeds 100000000, so Offset is 1 and positions 8, 4, 9, 7, 6, 3 give
        ' the lock 698426.
        If serialNumber < 0 Then serialNumber = -serialNumber
        sTxt = CStr(serialNumber)

        While Len(sTxt) < 9
            sTxt = sTxt & sTxt
        End While

        If Len(sTxt) > 9 Then sTxt = Strings.Left(sTxt, 9)

        Lock1y = CInt(Val(sTxt))
        ' A nine-digit value is at most 999999999, so doubling it stays within the Integer range.
        Lock1x = (Lock1y * 2)

        sTxt = LTrim(CStr(Lock1x))

        If Len(sTxt) > 9 Then sTxt = Strings.Left(sTxt, 9)

        If Val(sTxt) > 100000000 Then
            Offset = 1
        Else
            Offset = 0
        End If

        ''Rearrange positions of Lock nbr
        sX = ""
        sX = sX & Mid(sTxt, 7 + Offset, 1)
        sX = sX & Mid(sTxt, 3 + Offset, 1)
        sX = sX & Mid(sTxt, 8 + Offset, 1)
        sX = sX & Mid(sTxt, 6 + Offset, 1)
        sX = sX & Mid(sTxt, 5 + Offset, 1)
        sX = sX & Mid(sTxt, 2 + Offset, 1)


        UserLockNbr = sX
        sLockNbr = UserLockNbr

    End Sub

    Private Function Crc16(ByVal crc As Integer, ByVal b As Byte) As Integer


        Dim I As Byte ''0 to 7

        For I = 0 To 7
            Dim bflag As Integer = (crc And 1) Xor IIf(b And (2 ^ I), 1, 0)
            crc = (crc And &HFFFF&) \ 2
            If bflag Then crc = crc Xor &H8408
        Next I

        Crc16 = crc

    End Function

    Public Function CalcCrc16(ByVal buf As String) As String

        Dim Working As Integer : Working = &H8408 ''Initial CRC value
        Dim I As Integer

        For I = 1 To Len(buf)
            Working = Crc16(Working, CByte(Asc(Mid(buf, I, 1))))
        Next I

        CalcCrc16 = Chr(64 + Val(Mid(CStr(Working), 1, 1))) &
           Chr(64 + Val(Mid(CStr(Working), 2, 1))) &
           Chr(64 + Val(Mid(CStr(Working), 3, 1))) &
           Chr(64 + Val(Mid(CStr(Working), 4, 1)))

    End Function

    ''' <summary>
    ''' Passes every key through unchanged; only a null character is marked handled and so dropped.
    ''' </summary>
    Private Sub TxtKeyBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtKeyBox.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Function HiByte(ByVal w As Integer) As Byte
        Dim HiByteRet As Byte
        Dim OverflowMask As Integer
        ' Bit 15 (the overflow bit) becomes bit 7 of the result
        If (w And &H8000) <> 0 Then OverflowMask = &H4000
        ' Bits 14-8 of the input word
        HiByteRet = CByte((w And &H7FFE) \ 256)
        ' For &HABCD the mask leaves &H2BCC and dividing by 256 gives &H2B; the set bit 15 then
        ' adds &H80, so the result is &HAB.
        HiByteRet = CByte(HiByteRet Or (OverflowMask \ 128))
        Return HiByteRet

    End Function

    Public Function LoByte(ByVal w As Integer) As Byte

        ' Keeps only the low eight bits, so &HABCD gives &HCD.
        Return CByte(w And &HFF)

    End Function

    ''' <summary>
    ''' Together with the LostFocus handler, keeps the prompt text in the owner box only while the
    ''' box is empty and unfocused.
    ''' </summary>
    Private Sub TxtOwner_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TxtOwner.GotFocus
        If TxtOwner.Text = "Enter your Company name here" Then TxtOwner.Text = ""
    End Sub

    Private Sub TxtOwner_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TxtOwner.LostFocus
        If TxtOwner.Text.Trim = "" Then TxtOwner.Text = "Enter your Company name here"
    End Sub
    ''' <summary>
    ''' Compares the current year and month with the purchase month one year later, both as
    ''' six-character yyyymm text so that string order matches date order. A later current month
    ''' means expired and the same month means expiring now; both show a renewal message. Expiry
    ''' also sets LicenceExpired to -1, RunMode to Demo and the user name to Unregistered.
    ''' </summary>
    Public Sub TestExpiry()
        'Present given date
        YY = CShort(Val(Mid(PurchaseDate, 1, 4)))
        MM = CShort(Val(Mid(PurchaseDate, 5, 2)))
        YY = CShort(YY + 1)

        sMM = CStr(MM)
        If Len(sMM) = 1 Then sMM = "0" & sMM

        Dim sRegDate As String = CStr(YY) & sMM

        ' The year is read from characters 7-10 and the month from characters 4-5 of the date
        ' text, so this depends on a dd/MM/yyyy short-date layout.
        YY = CShort(Val(Mid(CStr(Date.Now), 7, 4)))
        MM = CShort(Val(Mid(CStr(Date.Now), 4, 2)))

        sMM = CStr(MM)
        If Len(sMM) = 1 Then sMM = "0" & sMM

        Dim sExpDate As String : sExpDate = CStr(YY) & sMM
        N = 0
        sX = ""
        If sExpDate > sRegDate Then
            sX = "EXPIRED"
            MM = CShort(Val(Mid(sRegDate, 5, 2)))
            sExpiryMonth = Months(MM) & " " & Strings.Left(sRegDate, 4)

        End If

        If sExpDate = sRegDate Then
            sX = "EQUAL"

        End If

        ' When neither case applies, the loop steps forward a month at a time from the purchase
        ' month. It stops on reaching the current month, on passing the expiry month, or after
        ' eleven steps. It leaves sX as a yyyymm value, so no message is shown.
        If sX = "" Then
            Dim iRegY As Short = CShort(Val(Mid(PurchaseDate, 1, 4)))
            Dim iRegM As Short = CShort(Val(Mid(PurchaseDate, 5, 2)))
            sMM = CStr(iRegM)
            If Len(sMM) = 1 Then sMM = "0" & sMM

            ''Increment month each time, then check if equal etc.
            sX = CStr(iRegY) & sMM

            Do
                If sX = sExpDate Then Exit Do
                iRegM = CShort(iRegM + 1)
                If iRegM > 12 Then
                    iRegM = 1
                    iRegY = CShort(iRegY + 1)
                End If
                sMM = CStr(iRegM)
                If Len(sMM) = 1 Then sMM = "0" & sMM
                sX = CStr(iRegY) & sMM
                If sX > sRegDate Then Exit Do

                N = N + 1
                If N = 11 Or N = 12 Or N >= 13 Then Exit Do
            Loop

        End If

        LicenceExpired = 0
        sTxt = sGreeting & vbCrLf
        If sX = "EXPIRED" Then sTxt = sTxt & "    Unfortunately your Cargo Licence expired in " & sExpiryMonth & vbCrLf
        If sX = "EQUAL" Then sTxt = sTxt & "    Your Licence will expire at the end of this month." & vbCrLf & vbCrLf
        If sX = "EXPIRED" Or sX = "EQUAL" Then
            sTxt = sTxt & "    Please contact 'support@vendor.example' " & vbCrLf & vbCrLf
            sTxt = sTxt & "  - Please quote your NFP Reports " & UserLockNbr & vbCrLf & vbCrLf
            sTxt = sTxt & "  - An Annual Maintenance fee is required. " & vbCrLf
            sTxt = sTxt & "  - The fee covers new reports and features since your last purchase." & vbCrLf & vbCrLf
            sTxt = sTxt & "  - A new Licence key will be provided once payment is made." & vbCrLf & vbCrLf
            sTxt = sTxt & "While Cargo is not registered report content will be limited."
            N = MsgBox(sTxt, 1, "Licence Renewal")
        End If

        If sX = "EXPIRED" Then
            RunMode = "Demo"
            UserName = "Unregistered"
            LicenceExpired = -1
        End If
    End Sub

    ''' <summary>
    ''' Win32 call that fills in the volume serial CreateLock builds the lock from.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

    Private Sub GotResultsOfLicenseCheck(ByVal summary As LicenseSummary)

        ' Copies the licence check result into the fields Register reads: State becomes
        ' LicenceStatus, and Owning becomes the amount shown in the unpaid messages.
        LicenceStatus = CShort(summary.State)
        AmountPayable = CDec(summary.Owning)

    End Sub


    ''' <summary>
    ''' Escape closes the form, and F1 opens help for this form's HelpContextID.
    ''' </summary>
    Private Sub RegNbr_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Keys.F1 Then
            Main_Form.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, 15, HelpContextID)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the lock, then runs Register on TestKey with LicenceStatus set to 1, so Register
    ''' takes its status-1 branches. On success UserKey is set back to the full key held in
    ''' StartKey.
    ''' </summary>
    Public Async Sub ValidateKey()

        ''Tests the given key (TestKey) against this machine's lock.

        Okay = True

        CreateLock(UserLockNbr)

        LicenceStatus = -1

        sCheckLock = "CR-" & sLockNbr

        LicenceStatus = 1

        If Okay Then

            Register()

            If RegOkay Then

                UserKey = StartKey

            End If

        End If

    End Sub

End Class
