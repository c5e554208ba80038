Imports System.Runtime.InteropServices

Namespace My
    ' The following events are available for MyApplication:
    '
    ' Startup: Raised when the application starts, before the startup form is created.
    ' Shutdown: Raised after all application forms are closed.  This event is not raised if the application terminates abnormally.
    ' UnhandledException: Raised if the application encounters an unhandled exception.
    ' StartupNextInstance: Raised when launching a single-instance application and the application is already active. 
    ' NetworkAvailabilityChanged: Raised when the network connection is connected or disconnected.
    Partial Friend Class MyApplication

        ' Returns true if it is OEM install from common library solution
        Public IsOem As Boolean = False

        <DllImport("kernel32.dll", EntryPoint:="LoadLibrary", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Public Shared Function LoadLibrary(libFilename As String) As IntPtr
        End Function

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup

            IsOem = Global.Ellerix.TORRADORCommon.EnumAndConstant.GetOemStatus()

            LoadLibrary(".\" + ALTEXCHANGENAME)
            If Not String.IsNullOrEmpty(Command()) Then
                ' Command() returns the raw command line, so a quoted path still ends with a
                ' closing quote after the extension. Both forms are accepted.
                If Command().EndsWith(DELEGATERESOLVERINSTRUCTIONPACKAGEEXT) OrElse Command().EndsWith(DELEGATERESOLVERINSTRUCTIONPACKAGEEXT + CHR(34)) Then
                    ' The quotes are trimmed before the file check so that a quoted path resolves.
                    If System.IO.File.Exists(Command().Trim(CHR(34))) Then
                        Try
                            ' This sets the package on the default FrmDelegate instance, which
                            ' OnCreateMainForm later uses as the main form.
                            Global.Ellerix.ExchangeDelegatesProcessor.FrmDelegate.infopkg = Global.Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange.Migration.DelegateResolverInstructionPackage.GetInstructionPackage(FileIO.FileSystem.ReadAllText(Command.Trim(CHR(34))))
                            If Global.Ellerix.ExchangeDelegatesProcessor.FrmDelegate.infopkg Is Nothing Then Throw New FormatException()
                        Catch
                            MsgBox("A *" + DELEGATERESOLVERINSTRUCTIONPACKAGEEXT + " file was specified on the command line but could not be parsed.  The file could be in use or malformed." + vbCr _
                                   + "File Specified: " + Command(), vbCritical, "Bad File:")
                            ' Exit codes: 1 means the file could not be parsed, 2 that it was not
                            ' found, 3 that the inline text was bad, and 4 that setup was
                            ' cancelled.
                            Environment.Exit(1)
                        End Try
                    Else
                        MsgBox("A *" + DELEGATERESOLVERINSTRUCTIONPACKAGEEXT + " file was specified on the command line but could not be found.  Perhaps the path to the file is incorrect?" + vbCr _
                               + "File Specified: " + Command(), vbCritical, "Bad File:")
                        Environment.Exit(2)
                    End If
                Else
                    ' Any command line not ending in the extension is parsed as the package text
                    ' itself.
                    Try
                        Global.Ellerix.ExchangeDelegatesProcessor.FrmDelegate.infopkg = Global.Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange.Migration.DelegateResolverInstructionPackage.GetInstructionPackage(Command())
                        If Global.Ellerix.ExchangeDelegatesProcessor.FrmDelegate.infopkg Is Nothing Then Throw New FormatException()
                    Catch ex As Exception
                        MsgBox("This application requires a properly formatted command line for operation.  The command line supplied could not be parsed.  Please contact support@vendor.example", vbCritical, "Incorrect Command:")
                        Environment.Exit(3)
                    End Try
                End If
            Else
                Dim startForm As New Global.Ellerix.ExchangeDelegatesProcessor.frmMain
                If startForm.ShowDialog() = DialogResult.Cancel Then
                    ' The process ends here, before the main form is created.
                    Environment.Exit(4)
                End If
            End If
        End Sub

    End Class

End Namespace
