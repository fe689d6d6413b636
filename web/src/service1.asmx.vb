' Declares an ASMX web service that exposes no web methods. Its only logic creates the component
' container in the constructor and disposes of it along with the service.
Imports System.Web.Services

<System.Web.Services.WebService(Namespace:="http://tempuri.org/web/Service1")> _
Public Class Service1
    Inherits System.Web.Services.WebService

#Region " Web 服务设计器生成的代码 "

    '该调用是 Web 服务设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    'ASP.NET 所必需的
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        '该调用是 Web 服务设计器所必需的。
        InitializeComponent()
    End Sub

    '组件由 ASP.NET 使用
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        '不要删除此过程; Web 服务设计器要求使用它。
        If disposing Then
            ' The check keeps Dispose from being called on a container that was never created.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
