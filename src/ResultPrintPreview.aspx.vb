Imports Cylaza.Mediware.CAS.Core

' Shows the rows that the result screens put in Session("PrintData"): Page=ResultPrint or ResultPreview.
Public Class ResultPrintPreview
    Inherits System.Web.UI.Page
    Protected lblTitle As Label
    Protected grdPrintData As GridView

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call New GenFunction().CheckSession()
        lblTitle.Text = If(Request("Page") = "ResultPreview", "Previous Results", "Result Print")
        grdPrintData.DataSource = Session("PrintData")
        grdPrintData.DataBind()
    End Sub
End Class
