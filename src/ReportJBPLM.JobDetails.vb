' Appends one job's details to parallel module-level arrays that share the index TotJobSub. For
' JBWMGN it copies only the current job's UID, code and name; otherwise it looks the job up by UID
' through the AccountRight job service and records the full set of fields. IncreaseArray grows
' every array together, so they all stay the same size.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Communication
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Filtering
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports System.IO
Imports System
Imports System.Drawing.Point

Partial Module ReportJBPLM
    Public Sub GetJobDetails()
        ' Only UID, code and name are filled here; the other arrays keep whatever that slot
        ' already held.
        If RptNo = "JBWMGN" Then 'We have not generated a Job List 
            TotJobSub += 1
            If TotJobSub > MaxJobSub Then IncreaseArray()
            JobUID(TotJobSub) = XCrtGuid.ToString
            JobCode(TotJobSub) = sCrtJobCode
            JobName(TotJobSub) = sCrtJobName
        Else ' use the APIcall to read all Job details 
            Dim MyJobService As New JobService(APIConfig, Nothing, APITokens)
            Dim MyJobCol As New Collection
            Dim Job As Contracts.Version2.GeneralLedger.Job

            Try
                ' The OData filter limits the range query to jobs whose UID equals XCrtGuid.
                sX = "?$filter=UID eq guid'" + XCrtGuid.ToString + "'"
                Dim JobList = MyJobService.GetRange(APIDataFile, sX, APICredentials)
                If JobList.Items.Count = 0 Then
                Else
                    For Each Job In JobList.Items
                        MyJobCol.Add(Job)
                    Next
                End If

            Catch ex As Exception
                ' On any read failure no entry is appended, and EscapeKeyPressed and Okay are set
                ' before returning.
                sX = "Error when reading Jobs details " + vbCrLf
                sX += (InterpretMYOBException(ex))

                MessageBox.Show(sX, "An Error has occured ")
                EscapeKeyPressed = True
                Okay = False
                Return
            End Try

            ' Exit For at the end stores only the first returned job, so at most one entry is
            ' added, and an empty result adds none.
            For Each Job In MyJobCol
                TotJobSub += 1
                If TotJobSub > MaxJobSub Then IncreaseArray()
                JobUID(TotJobSub) = Job.UID.ToString
                JobCode(TotJobSub) = Job.Number
                JobName(TotJobSub) = Job.Name
                JobDescr(TotJobSub) = Job.Description
                JobHeader(TotJobSub) = Job.IsHeader
                JobLevel(TotJobSub) = 0

                ' Each of these reads is wrapped separately, so a failure such as ParentJob being
                ' Nothing leaves those slots unchanged instead of stopping the loop.
                Try
                    JobStart(TotJobSub) = Job.StartDate
                Catch ex As Exception
                End Try
                Try
                    JobFinish(TotJobSub) = Job.FinishDate
                Catch ex As Exception
                End Try
                JobManager(TotJobSub) = Job.Manager
                Try
                    JobParentUID(TotJobSub) = Job.ParentJob.UID.ToString
                    JobParentCode(TotJobSub) = Job.ParentJob.Number
                Catch ex As Exception
                End Try
                JobOpBal(TotJobSub) = 0
                If Job.IsActive = True Then sX = "" Else sX = "Y"
                JobIsInactive(TotJobSub) = sX
                JobFlag(TotJobSub) = ""
                JobIsActive(TotJobSub) = -1
                Exit For
            Next

        End If
    End Sub


    Private Sub IncreaseArray()
        ' With MaxJobSub at 100, the 101st append raises it to 200, and ReDim Preserve keeps the
        ' existing entries. Any new parallel array must be added here too.
        MaxJobSub += 100
        ReDim Preserve JobUID(MaxJobSub)
        ReDim Preserve JobCode(MaxJobSub)
        ReDim Preserve JobName(MaxJobSub)
        ReDim Preserve JobDescr(MaxJobSub)
        ReDim Preserve JobHeader(MaxJobSub)
        ReDim Preserve JobLevel(MaxJobSub)
        ReDim Preserve JobStart(MaxJobSub)
        ReDim Preserve JobFinish(MaxJobSub)
        ReDim Preserve JobManager(MaxJobSub)
        ReDim Preserve JobParentUID(MaxJobSub)
        ReDim Preserve JobParentCode(MaxJobSub)
        ReDim Preserve JobOpBal(MaxJobSub)
        ReDim Preserve JobIsInactive(MaxJobSub)
        ReDim Preserve JobFlag(MaxJobSub)
        ReDim Preserve JobIsActive(MaxJobSub)
    End Sub
End Module
