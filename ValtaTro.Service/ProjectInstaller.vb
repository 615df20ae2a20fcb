Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess

''' <summary>
''' Lets installutil install the service. The Manager passes /name (the service name) and /account
''' in its own numbering: 0 LocalService, 1 LocalSystem, 2 User.
''' </summary>
<RunInstaller(True)>
Public Class ProjectInstaller
    Inherits Installer

    ''' <summary>
    ''' Defaults kept when installutil gets no /name or a missing or unknown /account: the service
    ''' ValtaTroAgentSvc, started automatically under LocalSystem.
    ''' </summary>
    Private ReadOnly processInstaller As New ServiceProcessInstaller With {.Account = ServiceAccount.LocalSystem}
    Private ReadOnly serviceInstaller As New ServiceInstaller With {.ServiceName = "ValtaTroAgentSvc", .StartType = ServiceStartMode.Automatic}

    Public Sub New()
        Installers.Add(processInstaller)
        Installers.Add(serviceInstaller)
    End Sub

    ''' <summary>
    ''' Parameters are applied before the base call because the base installers read ServiceName and
    ''' Account while they run.
    ''' </summary>
    Public Overrides Sub Install(stateSaver As IDictionary)
        ApplyParameters()
        MyBase.Install(stateSaver)
    End Sub

    ''' <summary>
    ''' Applying /name here too lets a service that was installed under another name be removed
    ''' under that name.
    ''' </summary>
    Public Overrides Sub Uninstall(savedState As IDictionary)
        ApplyParameters()
        MyBase.Uninstall(savedState)
    End Sub

    Private Sub ApplyParameters()
        Dim name As String = Context.Parameters("name")
        If Not String.IsNullOrEmpty(name) Then serviceInstaller.ServiceName = name

        ' Values other than 0, 1 or 2 leave the account unchanged; with User and no Username or
        ' Password set, the installer asks for the credentials.
        Select Case Context.Parameters("account")
            Case "0"
                processInstaller.Account = ServiceAccount.LocalService
            Case "1"
                processInstaller.Account = ServiceAccount.LocalSystem
            Case "2"
                processInstaller.Account = ServiceAccount.User
        End Select
    End Sub
End Class
