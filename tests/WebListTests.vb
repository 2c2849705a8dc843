Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Xunit

Public Class WebListTests

    <Fact>
    Public Sub StatusListsInEnglishOrThai()
        ' Values come back as the -1 placeholder, then 1, 2, 99, 3, 4, so index 2 is the approved
        ' status. Passing 3 gives Thai texts.
        Assert.Equal({-1, 1, 2, 99, 3, 4}, Documents.Status(1).Select(Function(s) s.Value))
        Assert.Equal("Approved Document", Documents.Status(1)(2).Text)
        Assert.Equal("อนุมัติเอกสาร", Documents.Status(3)(2).Text)
        ' The transfer list is the same without 4.
        Assert.Equal({-1, 1, 2, 99, 3}, Documents.StatusTransfer(2).Select(Function(s) s.Value))
        Assert.Equal("Finish Document", Documents.StatusForPORO(1)(5).Text)
        ' An ActionForm argument swaps in the texts for that search screen, including the trailing
        ' space after PR.
        Assert.Equal("PR ", Documents.Status(1, Documents.ActionForm.SearchPRForCreatePO)(2).Text)
        Assert.Equal("เอกสารค้างรับสินค้า", Documents.Status(2, Documents.ActionForm.SearchPurchaseForCreateROPO)(2).Text)
    End Sub

    <Fact>
    Public Sub ClickOnceButtonGuardsDisablesAndPostsBack()
        Dim page As New Page()
        Dim button As New HtmlButton() With {.ID = "btnSave"}
        page.Controls.Add(button)
        Documents.ClickOnceButton(page, button)
        Dim onclick As String = button.Attributes("onclick")
        ' The handler first runs ASP.NET client validation when it exists and returns false if
        ' validation fails. Only then does it disable the button and post back with the control's
        ' ID, so a failed validation never leaves the button disabled.
        Assert.StartsWith("if (typeof(Page_ClientValidate) == 'function') { if (Page_ClientValidate() == false) { return false; }} ", onclick)
        Assert.Contains("this.disabled = true;", onclick)
        Assert.EndsWith("__doPostBack('btnSave','');", onclick)
    End Sub

End Class
