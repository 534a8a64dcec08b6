' Code-behind for the InsHome page. On first load it checks the session, copies the insurance
' period range into the hdnPeriodRange hidden field and registers a script that focuses the status
' input. Three shared web methods serve client calls without a page instance and read the user's
' identity from the session. Two of them build links to the add-request pages from the user's menu
' rows, and one converts and validates a patient number.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.IO
Imports System.Web
Imports System.Web.Services
Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports System.Data.OleDb
Imports Cylaza.Mediware.Cas.Domain.COM

Partial Public Class INS_InsHome
    Inherits System.Web.UI.Page

#Region " Global Variables "
    ''' <summary>
    ''' These helpers are created per page instance, so each request gets fresh objects.
    ''' </summary>
    Dim objGenFun As New GenFunction
    Dim _INSBLL As New InsuranceBLL
#End Region

#Region " Page Events "

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first GET loads the period range; on postback the hidden field keeps the value
        ' posted back by the browser.
        If Page.IsPostBack = False Then
            objGenFun.CheckSession()
            Dim dt As DataTable
            dt = _INSBLL.GetInsurancePeriodRange()
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Only the first row's INC_PERIODRANGE is used; a DBNull, an empty table or
                    ' Nothing leaves the field empty.
                    If Not IsDBNull(dt.Rows(0)("INC_PERIODRANGE")) Then
                        hdnPeriodRange.Value = dt.Rows(0)("INC_PERIODRANGE")
                    End If
                End If
            End If
            RunScript("$('#op_Status').focus();", True)
        End If
        ' This runs on every request, so a first load checks the session twice.
        objGenFun.CheckSession()
    End Sub

#End Region

#Region "Functions/Subs"
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            ' Wrapping defers the script until the DOM is ready; for example, X becomes
            ' $(document).ready(function() {   X});.
            Script = "$(document).ready(function() {" & _
                      "   " & Script & _
                      "});"
        End If
        ' The key joins the current time, to the second, with the next value from Rnd, so blocks
        ' registered in the same second still get distinct keys; ScriptManager skips a block whose
        ' type and key are already registered.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    Sub RunScript(ByVal Control As Object, ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {" & _
                      "   " & Script & _
                      "});"
        End If
        ' Same as the overload above, but registered against the given control and its type
        ' instead of the page.
        ScriptManager.RegisterClientScriptBlock(Control, Control.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
#End Region


    Protected Sub btn_addnewrequest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_addnewrequest.Click

    End Sub

    'Web Method
    <WebMethod()> _
    Public Shared Function geturl() As String
        Dim gblBAL As New InsuranceBLL
        Dim dtuserdata As New DataTable
        Dim geturlpath As String

        ' A shared method has no page instance, so the user's HoCode, UserCode and UserName come
        ' from the current session; the fixed arguments "IN", "E", "" and the page name narrow the
        ' rows.
        dtuserdata = gblBAL.GetUserMenuData(HttpContext.Current.Session("HoCode"), HttpContext.Current.Session("UserCode"), HttpContext.Current.Session("UserName"), "IN", "E", "", "AddInsPreRequest.aspx")
        If dtuserdata.Rows.Count > 0 Then
            Dim dr As DataRow = Nothing
            Dim urlpath_add As String = "AddInsPreRequest.aspx?"
            ' The row is picked again by MenuUrl, and its MenuId and MenuGroupId fill the query;
            ' for example, MenuId 12 and MenuGroupId 3 give
            ' AddInsPreRequest.aspx?Nsubmenuid=12&Submenuid=3&Module=IN.
            dr = dtuserdata.Select("MenuUrl='" & "AddInsPreRequest.aspx" & "'")(0)
            urlpath_add += "Nsubmenuid=" & dr("MenuId")
            urlpath_add += "&Submenuid=" & dr("MenuGroupId") & "&Module=IN"
            geturlpath = urlpath_add
        End If
        Return geturlpath
    End Function
    'Web Method
    <WebMethod()> _
    Public Shared Function geturl_procreq() As String
        Dim gblBAL As New InsuranceBLL
        Dim dtuserdata As New DataTable
        Dim geturlpath As String

        ' Same lookup and URL building as geturl, for Ins_AddProcRequest.aspx.
        dtuserdata = gblBAL.GetUserMenuData(HttpContext.Current.Session("HoCode"), HttpContext.Current.Session("UserCode"), HttpContext.Current.Session("UserName"), "IN", "E", "", "Ins_AddProcRequest.aspx")
        If dtuserdata.Rows.Count > 0 Then
            Dim dr As DataRow = Nothing
            Dim urlpath_add As String = "Ins_AddProcRequest.aspx?"
            dr = dtuserdata.Select("MenuUrl='" & "Ins_AddProcRequest.aspx" & "'")(0)
            urlpath_add += "Nsubmenuid=" & dr("MenuId")
            urlpath_add += "&Submenuid=" & dr("MenuGroupId") & "&Module=IN"
            geturlpath = urlpath_add
        End If
        Return geturlpath
    End Function

    <WebMethod()> _
    Public Shared Function checkPtID(ByVal paramData As Dictionary(Of String, String)) As String
        Dim _DietCancelDB As New DietBookCancelBLL
        Dim _homeDB As New RegistrationBLL
        Dim pnumber As String = ""
        Dim _pNobal As New PatientBLL
        Dim objgenfunn As New GenFunction
        ' A missing "type" key or any failing call lands in the Catch. The Catch logs the error
        ' and returns an empty string, as for an unknown patient number.
        Try
            ' The raw value under the "type" key is converted by PatientNumberConvert, and the
            ' trimmed result is what gets validated.
            pnumber = _pNobal.PatientNumberConvert(paramData("type"))
            Dim valid As String = ""
            valid = _homeDB.CheckValidOpNumber(pnumber.Trim())
            ' Either "False" or "0" from CheckValidOpNumber counts as invalid; any other text
            ' passes, and the converted number is returned untrimmed.
            If valid = "False" Or valid = "0" Then
                objgenfunn.RunScript("ShowError('Warning','No such patient.');", True, False)
                Return ""
            End If
            Return pnumber
        Catch ex As Exception
            objgenfunn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                                   " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A plain holder for a patient number and name as public fields.
    ''' </summary>
    Public Class Patient
        Public Ptno As String
        Public Ptname As String
    End Class

End Class
