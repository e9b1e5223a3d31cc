' Dialog that turns a chosen financial year and a From/To pair of months into start and end date
' strings. Load fills both month lists in financial-year order beginning at FirstMonth and
' restores earlier choices from shared state. Okay maps list positions back to calendar months and
' years, checks their order, writes FromDateX, ToDateX and the shared financial-year bounds, and
' closes only while ExitOkay stays true. The shared flags OnlyToNeeded, OnlyFromNeeded,
' AnyTwelveMonths and AnyDateRange choose which lists are used and how the To list is counted.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class DateRangeMth
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result strings for after the dialog closes; each is changed only when CheckTheDate hands
    ''' back a non-empty string.
    ''' </summary>
    Public FromDateX As String
    ''' <summary>
    ''' List positions of the last From and To choices; Load reads FirstMthIndex to reselect the
    ''' From month. LastMth is the month before FirstMonth, e.g. 6 when the year starts in July and
    ''' 12 when it starts in January.
    ''' </summary>
    Public FirstMthIndex, LastMthIndex, LastMth As Short
    Public ToDateX As String

    Private Sub CmdOkay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOkay.Click
        Dim iYear As Short
        Dim jMth, jYear As Short
        Dim kMth, kYear As Short
        Dim sX, S1, Syear, S3 As String

        sX = ""
        S1 = ""
        Syear = ""
        S3 = ""

        ExitOkay = True

        ' Combo positions 0 to 3 match the items Load adds, from CurrentYear + 1 down to
        ' CurrentYear - 2, so iYear is the year the financial year ends in.
        If CmbFinYear.SelectedIndex = 0 Then
            iYear = CurrentYear + 1
        ElseIf CmbFinYear.SelectedIndex = 1 Then
            iYear = CurrentYear
        ElseIf CmbFinYear.SelectedIndex = 2 Then
            iYear = CurrentYear - 1
        ElseIf CmbFinYear.SelectedIndex = 3 Then
            iYear = CurrentYear - 2
        End If

        SelectedYear = iYear

        ' With only a To month, the start is taken as the first month of the financial year.
        If OnlyToNeeded <> 0 Then
            jMth = FirstMonth
            jYear = 2000
        End If

        If Not OnlyToNeeded Then
            FirstMthIndex = CShort(FromMth.SelectedIndex)
            ' Positions count from FirstMonth, so the sum wraps past December: FirstMonth 7 and
            ' position 8 give 15, then 3 (March).
            iMth = CShort(FromMth.SelectedIndex) + FirstMonth

            If iMth > 12 Then
                iMth = iMth - 12
            End If

            jMth = iMth
            ' Months up to LastMth fall in the ending year and the rest in the calendar year
            ' before; with FirstMonth 7, July to December get iYear - 1.
            If iMth >= 1 And iMth <= LastMth Then
                jYear = iYear
            Else
                jYear = iYear - 1
            End If

        End If

        If Not OnlyFromNeeded Then
            LastMthIndex = CShort(ToMth.SelectedIndex)
            ' Here the To list starts at the From month, so its position is an offset from jMth:
            ' jMth 10 and position 5 give 15, wrapped to 3.
            If AnyTwelveMonths <> 0 Then
                iMth = CShort(ToMth.SelectedIndex) + jMth

                If iMth > 12 Then
                    iMth = iMth - 12
                End If

                kMth = iMth
                kYear = iYear
                If kMth >= 1 And kMth <= LastMth Then
                    kYear = iYear
                    ' A start month after the end month in the same year wraps into the year before.
                    If jYear = kYear And jMth > kMth Then
                        jYear = jYear - 1
                    End If
                Else
                    ' An end month after LastMth lies in the earlier calendar year; the start
                    ' moves back a year when it would otherwise come after the end.
                    If kMth >= LastMth Then
                        kYear = iYear - 1
                        If jMth > kMth Or jYear > kYear Then
                            jYear = jYear - 1
                        End If
                    End If
                End If
            Else
                If OnlyToNeeded <> 0 Then
                    jMth = FirstMonth
                End If
                ' Otherwise the To list is in financial-year order like the From list, so both
                ' positions are offsets from FirstMonth.
                iMth = CShort(ToMth.SelectedIndex) + FirstMonth

                If iMth > 12 Then
                    iMth = iMth - 12
                End If

                kMth = iMth
                kYear = iYear
                If kMth >= 1 And kMth <= LastMth Then
                    kYear = iYear
                Else
                    ' An end month past LastMth that is not before the start belongs to the
                    ' earlier calendar year; if the To position precedes the From position the
                    ' start moves back too.
                    If kMth >= jMth Then
                        kYear = iYear - 1
                        If FirstMthIndex > LastMthIndex Then
                            jYear = jYear - 1
                        End If
                    End If
                End If

                ' Rejects an end month before the start month, and, when the year does not begin
                ' in January, a start in the ending part (1 to LastMth) paired with an end in the
                ' opening part (FirstMonth to 12).
                If Not AnyDateRange Then
                    If kMth < jMth And kMth > LastMth Then
                        ExitOkay = False
                    End If

                    If FirstMonth = 1 Then
                        If kMth < jMth Then
                            ExitOkay = False
                        End If
                    Else
                        If jMth >= 1 And jMth <= LastMth Then
                            If kMth < jMth Then
                                ExitOkay = False
                            End If
                        End If

                        If jMth >= 1 And jMth <= LastMth Then
                            If kMth >= FirstMonth And kMth <= 12 Then
                                ExitOkay = False
                            End If
                        End If

                    End If
                End If
            End If
        End If


        If ExitOkay Then

            ' February's length follows kYear, the end date's year, and that length is used again
            ' for the end of the AnyTwelveMonths year.
            If (kYear Mod 4) = 0 Then
                MthDays(2) = 29
            Else
                MthDays(2) = 28
            End If

            ' Dates are built unpadded in the order WinDateFormat names, day first for DMY and
            ' month first otherwise; S1 is read after CheckTheDate and kept only when non-empty.
            If WinDateFormat = "DMY" Then
                sX = "01" & "/" & jMth & "/" & jYear
            Else
                sX = jMth & "/" & "01" & "/" & jYear
            End If

            CheckTheDate(sX, S1)
            If S1 <> "" Then
                FromDateX = S1
            End If

            If WinDateFormat = "DMY" Then
                ' The end date uses the last day of kMth taken from MthDays.
                sX = MthDays(kMth) & "/" & kMth & "/" & kYear
            Else
                sX = kMth & "/" & MthDays(kMth) & "/" & kYear
            End If

            CheckTheDate(sX, S1)

            If S1 <> "" Then
                ToDateX = S1
                SelectedMonth = kMth

            End If

        End If

        ' A moving twelve-month year ends at kMth of kYear and starts the month after kMth a year
        ' earlier: kMth 3 gives start 01/04 of kYear - 1 and end 31/03 of kYear. When kMth is 12,
        ' M wraps to 1 and stays in kYear.
        If AnyTwelveMonths <> 0 Then
            N = kYear
            M = kMth + 1
            If M > 12 Then M = M - 12
            If M > kMth Then N = N - 1

            Syear = CStr(N)
            S3 = CStr(M)

            ' Month and day are zero-padded to two digits here, unlike the range dates above.
            If Len(S3) = 1 Then S3 = "0" & S3
            S1 = "01"

            If WinDateFormat = "DMY" Then
                StartFinancialYear = S1 & "/" & S3 & "/" & Syear
            Else
                StartFinancialYear = S3 & "/" & S1 & "/" & Syear
            End If

            Syear = CStr(kYear)
            N = kMth
            S3 = CStr(N)
            If Len(S3) = 1 Then S3 = "0" & S3
            S1 = CStr(MthDays(N))

            If WinDateFormat = "DMY" Then
                EndFinancialYear = S1 & "/" & S3 & "/" & Syear
            Else
                EndFinancialYear = S3 & "/" & S1 & "/" & Syear
            End If

        Else 'AnyTwelveMonths = 0

            ' The fixed financial year runs from FirstMonth to LastMth: FirstMonth 7 gives start
            ' 01/07 of iYear - 1 and end 30/06 of iYear; FirstMonth 1 keeps both in iYear.
            N = iYear
                ' Make sure is iYear not jYear as jYear could be from previous to iYear financial year thus start financial year prior to iYear
            If FirstMonth > 1 Then N = N - 1
            Syear = CStr(N)
            S3 = CStr(FirstMonth)
            If Len(S3) = 1 Then S3 = "0" & S3
            S1 = "01"
            If WinDateFormat = "DMY" Then
                StartFinancialYear = S1 & "/" & S3 & "/" & Syear
            Else
                StartFinancialYear = S3 & "/" & S1 & "/" & Syear
            End If

            Syear = CStr(iYear)
            N = FirstMonth + 11
            If N > 12 Then N = N - 12
            S3 = CStr(N)

            If Len(S3) = 1 Then S3 = "0" & S3
            ' The month's length in iYear, the year the financial year ends in.
            S1 = CStr(Date.DaysInMonth(iYear, N))

            If WinDateFormat = "DMY" Then
                EndFinancialYear = S1 & "/" & S3 & "/" & Syear
            Else
                EndFinancialYear = S3 & "/" & S1 & "/" & Syear
            End If

        End If

        If ExitOkay Then
            ' A range that crosses a calendar year may not end after LastMth unless AnyDateRange
            ' is set.
            If Not OnlyToNeeded And kYear <> jYear Then

                If AnyDateRange = 0 Then
                    If kMth > LastMth Then
                        ExitOkay = False
                    End If

                End If
            End If
        End If

        ' The mode flags are cleared on every Okay click, whether or not the form closes, so a
        ' later opening shows both lists unless they are set again.
        DateTypedIn = 0
        OnlyFromNeeded = 0
        OnlyToNeeded = 0

        If ExitOkay Then
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel.Click
        ' False marks a cancelled dialog; OnlyToNeeded is cleared here but OnlyFromNeeded is left
        ' as it was.
        ExitOkay = False
        OnlyToNeeded = 0
        Me.Close()

    End Sub

    Private Sub DateRangeMth_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.StartPosition = FormStartPosition.CenterScreen

        ' With only a To month, the From controls are hidden and the To controls moved into their
        ' place.
        If OnlyToNeeded <> 0 Then
            LblFrom.Hide()
            FromMth.Hide()
            Lblto.Location = New System.Drawing.Point(149, 35)
            ToMth.Location = New System.Drawing.Point(205, 33)
        End If

        If FirstMonth > 1 Then
            LastMth = FirstMonth - 1
        Else
            LastMth = FirstMonth + 11
        End If
        L = LastMth

        FromMth.Items.Clear()
        ToMth.Items.Clear()
        CmbFinYear.Items.Clear()

        ' L starts at LastMth so the first item added is Months(FirstMonth); with FirstMonth 4 the
        ' lists read April to March. The To list stays empty when only a From month is wanted.
        For I = 1 To 12
            L = L + 1
            If L = 13 Then
                L = 1
            End If
            FromMth.Items.Add(Months(L))
            If OnlyFromNeeded = 0 Then ToMth.Items.Add(Months(L))
        Next I

        sX = CStr(FromMth.Items.Item(1))

        If FirstMthIndex > 0 Then
            FromMth.Text = FromMth.Items.Item(FirstMthIndex)
        Else
            FromMth.Text = FromMth.Items.Item(0)
        End If

        ' SelectedMonth is a calendar month from an earlier Okay and is turned back into a list
        ' position: SelectedMonth 3 with FirstMonth 7 gives -4, then 8.
        If SelectedMonth > 0 Then
            iNbr = SelectedMonth - FirstMonth
            If iNbr < 0 Then
                iNbr = iNbr + 12
            End If
            ' In AnyTwelveMonths mode the To list starts at the From month set above.
            If AnyTwelveMonths <> 0 Then iNbr = iNbr - FromMth.SelectedIndex
            If iNbr < 0 Then iNbr = iNbr + 12
            If OnlyFromNeeded = 0 Then ToMth.Text = CStr(ToMth.Items.Item(iNbr))
        Else
            If OnlyFromNeeded = 0 Then ToMth.Text = ToMth.Items.Item(0)
        End If

        sX = "Year ending " & Months(LastMth) & " " & CurrentYear + 1
        CmbFinYear.Items.Add(sX)

        sX = "Year ending " & Months(LastMth) & " " & CurrentYear
        CmbFinYear.Items.Add(sX)

        sX = "Year ending " & Months(LastMth) & " " & CurrentYear - 1
        CmbFinYear.Items.Add(sX)

        sX = "Year ending " & Months(LastMth) & " " & CurrentYear - 2
        CmbFinYear.Items.Add(sX)

        ' Reselects the earlier financial year; a SelectedYear outside the four offered falls back
        ' to CurrentYear - 1.
        If SelectedYear = CurrentYear + 1 Then
            CmbFinYear.Text = CmbFinYear.Items(0)
        ElseIf SelectedYear = CurrentYear Then
            CmbFinYear.Text = CmbFinYear.Items(1)
        ElseIf SelectedYear = CurrentYear - 1 Then
            CmbFinYear.Text = CmbFinYear.Items(2)
        ElseIf SelectedYear = CurrentYear - 2 Then
            CmbFinYear.Text = CmbFinYear.Items(3)
        Else
            CmbFinYear.Text = CmbFinYear.Items(2)
        End If

        ' Starts False so closing the form by any route other than a passing Okay leaves it False.
        ExitOkay = False

        ' The list that is not used is disabled and greyed; in full mode the prompt text also
        ' changes.
        If OnlyFromNeeded <> 0 Then
            FromMth.Enabled = True
            FromMth.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ToMth.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
            ToMth.Enabled = False
        ElseIf OnlyToNeeded <> 0 Then
            ToMth.Enabled = True
            ToMth.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            FromMth.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
            FromMth.Enabled = False
        Else
            FromMth.Enabled = True
            FromMth.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ToMth.Enabled = True
            ToMth.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            Label2.Text = "Select the dates you require"
        End If

    End Sub

    ''' <summary>
    ''' Only in AnyTwelveMonths mode, rebuilds the To list to begin at the chosen From month, so To
    ''' positions count months from the start, and resets the To choice to that first month.
    ''' </summary>
    Private Sub FromMth_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FromMth.SelectedIndexChanged

        If AnyTwelveMonths <> 0 Then
            iMth = CShort(FromMth.SelectedIndex) + FirstMonth

            If iMth > 12 Then
                iMth = iMth - 12
            End If

            L = iMth - 1
            ToMth.Items.Clear()

            For I = 1 To 12
                L = L + 1
                If L = 13 Then
                    L = 1
                End If
                ToMth.Items.Add(Months(L))
            Next I
            ToMth.Text = CStr(ToMth.Items.Item(0))
        End If

    End Sub


End Class
