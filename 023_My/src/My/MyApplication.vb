' Handles application-wide events for a Windows Forms app. Startup sets the splash screen, routes
' UI-thread exceptions to a log file, sets the MapiHttpSupported environment variable from the
' Outlook version, and can pin the process to one processor before raising its priority. Unhandled
' exceptions are appended to the same log and the app keeps running. Network availability is
' cached from change events and read through NetAvailable.
Option Explicit On


Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' Starts True, so NetAvailable reports available until the first change event arrives.
        ''' </summary>
        Private _NetAvailable As Boolean = True
        Friend splash As frmSplash

        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            _NetAvailable = e.IsNetworkAvailable
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                ' If the splash form fails to build, the error is shown in a message box and
                ' startup continues.
                My.Application.SplashScreen = New frmSplash

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf THEX

            ' The variable is only set for major 14 with MajorRevision at least 7140, or major 15
            ' with at least 4569; any other version leaves it unset.
            Dim version As Version = Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2
            If version.Major = 14 Then
                If version.MajorRevision >= 7140 Then
                    Environment.SetEnvironmentVariable("MapiHttpSupported", "TRUE")
                End If
            ElseIf version.Major = 15 Then
                If version.MajorRevision >= 4569 Then
                    Environment.SetEnvironmentVariable("MapiHttpSupported", "TRUE")
                End If
            End If
            If Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("UseSingleProcessorAffinity", Ellerix.TORRADORCommon.HelperClass.AppSettingType.System, "Control", False, "") = True Then
                If Environment.ProcessorCount > 1 Then
                    ' Counts, for each processor index, how many processes with this process's
                    ' name, this one included, have that affinity bit set; a process whose
                    ' affinity cannot be read is skipped.
                    Dim processCounts(0 To Environment.ProcessorCount - 1) As Integer
                    For Each prc As Process In Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
                        For prcr As Integer = 0 To Environment.ProcessorCount - 1
                            Try
                                If (prc.ProcessorAffinity.ToInt32() And Math.Pow(2, prcr)) = Math.Pow(2, prcr) Then
                                    processCounts(prcr) += 1
                                End If
                            Catch
                            End Try
                        Next
                    Next
                    ' The strict less-than keeps the lowest index on ties. With 4 processors, this
                    ' process on mask 15 and two others on masks 1 and 2, counts are 2,2,1,1, so
                    ' processor 2 and mask 4 are chosen.
                    Dim leastCount As Integer = Int32.MaxValue
                    Dim chosenProcessor As Integer
                    For x As Integer = 0 To processCounts.GetUpperBound(0)
                        If processCounts(x) < leastCount Then
                            leastCount = processCounts(x)
                            chosenProcessor = x
                        End If
                    Next
                    ' Sets a single-bit mask, so chosenProcessor 3 gives mask 8.
                    Process.GetCurrentProcess.ProcessorAffinity = CType(Math.Pow(2, chosenProcessor), System.IntPtr)
                Else
                    Process.GetCurrentProcess.ProcessorAffinity = CType(1, System.IntPtr)
                End If
            End If
            Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.AboveNormal
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try

                ' Appends to the log, and any write failure is swallowed.
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & e.Exception.Message & vbCrLf & e.Exception.StackTrace & vbCrLf & If(e.Exception.InnerException IsNot Nothing, e.Exception.InnerException.ToString, "") & vbCrLf, True)
            Catch : End Try
            ' Keeps the application running after the exception.
            e.ExitApplication = False
        End Sub

        Private Sub THEX(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
            Try

                ' Logs UI-thread exceptions, without the inner exception.
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & e.Exception.Message & vbCrLf & e.Exception.StackTrace & vbCrLf & vbCrLf, True)
            Catch : End Try
        End Sub

        Public ReadOnly Property NetAvailable() As Boolean
            Get
                Return _NetAvailable
            End Get
        End Property
    End Class
End Namespace
