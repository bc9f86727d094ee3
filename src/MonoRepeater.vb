' Host fix, mapped over every asp:Repeater in Web.config: Mono's Repeater, bound to Nothing, keeps the item count of
' its last binding and rebuilds that many empty items on the next postback. Bound to Nothing, this one forgets the count,
' as the page expects of ASP.NET.
Public Class MonoRepeater
    Inherits System.Web.UI.WebControls.Repeater

    Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
        If DataSource Is Nothing Then ViewState.Remove("Items")
        MyBase.OnDataBinding(e)
    End Sub
End Class
