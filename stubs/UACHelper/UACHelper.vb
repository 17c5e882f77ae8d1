' Stand-in for the UACHelper package, which no registry here serves: the four members the client
' calls, answered from the running system (OS version, the EnableLUA policy, the current token's
' role) and a "runas" shell start.
Imports System.Security.Principal
Imports Microsoft.Win32

Public NotInheritable Class UACHelper

    Public Shared ReadOnly Property IsUACSupported As Boolean
        Get
            Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6
        End Get
    End Property

    Public Shared ReadOnly Property IsUACEnable As Boolean
        Get
            If Not IsUACSupported Then Return False
            Using key = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\System")
                Return key IsNot Nothing AndAlso CInt(key.GetValue("EnableLUA", 0)) <> 0
            End Using
        End Get
    End Property

    Public Shared ReadOnly Property IsElevated As Boolean
        Get
            Using id = WindowsIdentity.GetCurrent()
                Return New WindowsPrincipal(id).IsInRole(WindowsBuiltInRole.Administrator)
            End Using
        End Get
    End Property

    Public Shared Function StartElevated(startInfo As ProcessStartInfo) As Process
        startInfo.UseShellExecute = True
        startInfo.Verb = "runas"
        Return Process.Start(startInfo)
    End Function
End Class
