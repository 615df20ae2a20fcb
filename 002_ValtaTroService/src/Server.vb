Imports System.ServiceProcess

''' <summary>
''' The Windows service ValtaTroAgentSvc.
''' </summary>
Public Class Server
    Inherits ServiceBase

    Public Sub New()
        ServiceName = "ValtaTroAgentSvc"
    End Sub

    Public Shared Sub Main()
        ServiceBase.Run(New Server())
    End Sub
End Class
