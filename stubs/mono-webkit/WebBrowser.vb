' Stand-in browser engine for Mono's System.Windows.Forms.WebBrowser (MONO_BROWSER_ENGINE=webkit):
' Mono creates Mono.WebKit.WebBrowser from the assembly mono-webkit and casts it to IWebBrowser.
' IWebBrowser has an event whose delegate returns a value (CreateNewWindow), and Visual Basic can't
' declare one, so this class hands out a proxy instead: every call on IWebBrowser, INavigation,
' IWindow, IDocument or IElement goes to the Engine member of the same name and signature, and a
' member that Engine lacks does nothing and answers its type's default.

Namespace Mono.WebKit

    <Relay()>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    Friend Class RelayAttribute
        Inherits Runtime.Remoting.Proxies.ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return New Relay(serverType).GetTransparentProxy()
        End Function
    End Class

    Friend Class Relay
        Inherits Runtime.Remoting.Proxies.RealProxy
        Implements Runtime.Remoting.IRemotingTypeInfo

        Private target As New Engine(Me)

        Public Sub New(serverType As Type)
            MyBase.New(serverType)
        End Sub

        Public Property TypeName As String Implements Runtime.Remoting.IRemotingTypeInfo.TypeName

        Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements Runtime.Remoting.IRemotingTypeInfo.CanCastTo
            Return fromType.IsInterface AndAlso fromType.Assembly Is GetType(IWebBrowser).Assembly
        End Function

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then
                Return Runtime.Remoting.Services.EnterpriseServicesHelper.CreateConstructionReturnMessage(msg, GetTransparentProxy())
            End If
            Dim mc As IMethodCallMessage = msg
            Dim m As Reflection.MethodInfo = target.GetType().GetMethod(mc.MethodName, mc.MethodSignature)
            Dim ret As Type = DirectCast(mc.MethodBase, Reflection.MethodInfo).ReturnType
            Dim r As Object = Nothing
            Try
                If m IsNot Nothing Then r = m.Invoke(target, mc.Args)
            Catch ex As Reflection.TargetInvocationException
                Return New ReturnMessage(ex.InnerException, mc)
            End Try
            If r Is Nothing AndAlso ret.IsValueType AndAlso ret IsNot GetType(Void) Then r = Activator.CreateInstance(ret)
            Return New ReturnMessage(r, Nothing, 0, Nothing, mc)
        End Function
    End Class

End Namespace
