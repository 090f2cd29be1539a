' Installs or uninstalls a Windows service whose executable sits beside this program, using the
' .NET installer helper. Both button handlers first ask InstalledService whether a service with
' the fixed name exists, and run the installer only when that differs from the requested state.
' Outcomes and exception messages appear in message boxes. Pressing Escape closes the form.
Imports System
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Security.AccessControl
Imports System.Security.Principal

Public Class ServiceIU

    Private Sub cmdInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdINstall.Click
        Dim arg() As String

        Try
            Cursor = Cursors.WaitCursor
            If InstalledService() = False Then
                ReDim arg(0)
                ' The path comes from the startup folder, so the service executable must be
                ' deployed in the same directory as this program.
                arg(0) = Application.StartupPath() & "\DBxtraScheduleService.exe"

                ' Given only a path, InstallHelper runs the installers in that assembly as
                ' installutil would, and any failure reaches the catch below as an exception.
                ManagedInstallerClass.InstallHelper(arg)
                MessageBox.Show("The DBxtra Schedule Service was installed successfully.", "DBxtra .NET Schedule Server", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("The DBxtra Schedule Service is already installed.", "DBxtra .NET Schedule Server", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("The following exception occurred: " & ex.Message, "DBxtra .NET Schedule Server", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs after success, refusal and exception alike, so the wait cursor is always
            ' cleared.
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdUninstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUninstall.Click
        Dim arg() As String

        Try
            Cursor = Cursors.WaitCursor
            If InstalledService() = True Then
                ReDim arg(1)
                ' The /u switch makes InstallHelper run the uninstall steps instead of installing.
                arg(0) = "/u"
                arg(1) = Application.StartupPath() & "\DBxtraScheduleService.exe"

                ManagedInstallerClass.InstallHelper(arg)
                MessageBox.Show("The DBxtra Schedule Service was uninstalled successfully.", "DBxtra .NET Schedule Server", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("The DBxtra Schedule Service is not installed.", "DBxtra .NET Schedule Server", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("The following exception occurred: " & ex.Message, "DBxtra .NET Schedule Server", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Function InstalledService() As Boolean

        Try
            Using sc As New ServiceController("DBxtra Schedule Service")

                ' Reading ServiceName makes the controller look up the service and throws if no
                ' service has that name, which the catch turns into False; any other exception
                ' also returns False.
                Dim serv As String = sc.ServiceName

                Return True
            End Using

        Catch ex As Exception

            Return False

        End Try

    End Function

    Private Sub ServiceIU_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                Me.Close()
            End If
        Catch ex As Exception

        End Try


    End Sub
End Class
