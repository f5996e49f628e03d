Imports System.Data.SqlClient
Imports System.Security.AccessControl
Imports System.IO
Imports System.Web.UI

Partial Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Opens the registry key read-only and, on the first request only, copies the stored value
    ''' into the text box, so a value the user has edited and posted back is not overwritten before
    ''' Button1_Click saves it; if the key is absent, the box keeps whatever the markup gives it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim regKey As Microsoft.Win32.RegistryKey

        regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Cypress", False)
        If regKey IsNot Nothing Then
            If Not Page.IsPostBack Then
                txtSiteIDList.Text = regKey.GetValue("CommissionedSiteID")
            End If
            regKey.Close()
        End If

    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim regKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key for writing, creating it when absent, so the save works on a
        ' machine where Page_Load found nothing.
        regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Cypress", _
                 Microsoft.Win32.RegistryKeyPermissionCheck.Default)
        regKey.SetValue("CommissionedSiteID", txtSiteIDList.Text)
        regKey.Close()

    End Sub

    ''' <summary>
    ''' Each grid's update rebinds the other grid, so both reflect the changed data.
    ''' </summary>
    Protected Sub GridView1_RowUpdated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdatedEventArgs) Handles GridView1.RowUpdated
        GridView2.DataBind()
    End Sub

    Protected Sub GridView2_RowUpdated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdatedEventArgs) Handles GridView2.RowUpdated
        GridView1.DataBind()
    End Sub

    ''' <summary>
    ''' Paging is switched off and the grid rebound so that every row, not just the current page, is
    ''' rendered into the string that is written to the response as a file attachment.
    ''' </summary>
    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        GridView1.AllowPaging = False
        GridView1.DataBind()
        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.csv"
        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New System.Web.UI.HtmlTextWriter(stringWrite)
        GridView1.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        ' Response.End ends the response right after the grid's markup, so no page markup follows
        ' it.
        Response.End()
        GridView1.AllowPaging = True
    End Sub

    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        GridView2.AllowPaging = False
        GridView2.DataBind()
        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.csv"
        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New System.Web.UI.HtmlTextWriter(stringWrite)
        GridView2.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        Response.End()
        GridView2.AllowPaging = True
    End Sub
    ''' <summary>
    ''' Leaving this empty lets RenderControl render the grids outside the page's normal form
    ''' rendering during export.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
        'Overridden for the report export
    End Sub

End Class
