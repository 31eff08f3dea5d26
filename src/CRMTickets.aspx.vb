Imports Cylaza.Mediware.CAS.Domain
Imports System.Resources

Partial Class CRM_CRMTickets
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper for this page. It checks the session, registers client scripts and parses the
    ''' typed dates in both search handlers.
    ''' </summary>
    Dim _genFun As New GenFunction

    ''' <summary>
    ''' These date-part fields are scratch state written by GetPostedDay. Its results are left in
    ''' posttime and postday, so LoadTickets must read posttime right after each call, before the
    ''' next row overwrites it.
    ''' </summary>
    Dim hours As Long
    Dim seconds As Integer
    Dim minutes As Long
    Dim weeks As Long
    Dim days As Long
    Dim months As Long
    Dim years As Long
    Dim date1 As String
    Dim posttime As String
    Dim post_date As Date
    Dim postday As String
    Dim date2 As String

    ''' <summary>
    ''' The session check runs before anything else. Menu building, default dates and status binding
    ''' happen only on the first request. Both startup scripts are registered again on every
    ''' request, postbacks included.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckCRMSession()

        If Not IsPostBack Then
            LoadTicketSubMenu()
            ' An empty hdnTktMenu means no ticket menu has been chosen yet. The range then
            ' defaults to two calendar months back from today. Both dates are written as
            ' dd/MM/yyyy with the invariant culture, matching the format the search handlers
            ' parse.
            If hdnTktMenu.Value = "" Then
                txtFrom.Value = Today.Date.AddMonths(-2).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtToDate.Value = Today.Date.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                ddlStatus.ClearSelection()
            End If
            ' The status list is bound only on the first request. On postbacks the dropdown relies
            ' on its retained items, and the search handlers read SelectedIndex from them.
            fillStatus()
        End If

        _genFun.RunScript(Me, " setSelected(); ", True)
        _genFun.RunScript(Me, "datePick();", True)


    End Sub

    ''' <summary>
    ''' Binds the status table with TSC_STATUS as the text and TSC_ID as the value, then inserts ALL
    ''' with value "0" at index 0. The search handlers treat index 0 as "no status filter", so ALL
    ''' must stay first. A null or empty table leaves the dropdown untouched, without the ALL item.
    ''' Exceptions are logged and not rethrown.
    ''' </summary>
    Public Sub fillStatus()
        Try
            Dim objCrmBll As New CrmBLL
            Dim dtStatus As DataTable
            dtStatus = objCrmBll.GetCrmStatus
            If IsNothing(dtStatus) = False AndAlso dtStatus.Rows.Count > 0 Then
                ddlStatus.DataSource = dtStatus
                ddlStatus.DataTextField = "TSC_STATUS"
                ddlStatus.DataValueField = "TSC_ID"
                ddlStatus.DataBind()

                ddlStatus.Items.Insert(0, New ListItem("ALL", "0"))
            End If
        Catch ex As Exception
            Dim logGenFun As New GenFunction
            logGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list for the menu held in hdnTktMenu, using the current dates and status. It
    ''' checks that both dates parse but not that From is before To. A reversed range just builds a
    ''' filter with no possible match.
    ''' </summary>
    Protected Sub btnTempLoadMenu_ServerClick(sender As Object, e As EventArgs) Handles btnTempLoadMenu.ServerClick
        Dim fromDate As Date
        Dim toDate As Date

        Dim filter As String

        Dim ticketType As String

        ticketType = hdnTktMenu.Value

        If _genFun.ConvertToDate(txtFrom.Value.Trim(), fromDate, "dd/MM/yyyy") = False Then
            _genFun.RunScript(Me, "ShowError('Warning','Invalid From date');", False)
            Exit Sub
        End If

        If _genFun.ConvertToDate(txtToDate.Value.Trim(), toDate, "dd/MM/yyyy") = False Then
            _genFun.RunScript(Me, "ShowError('Warning','Invalid To date');", False)
            Exit Sub
        End If

        ' The SQL fragment is appended by GetTicketDetails. It spans 00:00:00 of the From day to
        ' 23:59:59 of the To day, so both end days are included; equal dates select that whole
        ' day. The dates are rewritten from the parsed Date values, so only dd/MM/yyyy digits
        ' reach the text.
        filter = " AND  CRMTICKETS.TSD_DATE>=to_date( '" & fromDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 00:00:00','dd/MM/yyyy hh24:mi:ss')"
        filter &= " AND CRMTICKETS.TSD_DATE<=to_date( '" & toDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 23:59:59','dd/MM/yyyy hh24:mi:ss')  "
        ' Index 0 is ALL, so no status clause is added for it. Any other status code is quoted
        ' with its single quotes doubled.
        If ddlStatus.SelectedIndex <> 0 Then
            filter &= "AND CRMTICKETS.TSC_ID='" & ddlStatus.SelectedValue.Trim().Replace("'", "''") & "' "
        End If
        LoadTickets(ticketType, filter)
        ' Registered again after the list HTML is replaced, so the client script runs against the
        ' new markup.
        _genFun.RunScript(Me, " setSelected(); ", True)
    End Sub

    ''' <summary>
    ''' Builds relative "ago" text in posttime and a short date in postday. The checks run in order
    ''' and each later one overwrites the text, so the coarsest unit that applies wins. For a ticket
    ''' created 90 minutes ago, seconds is 5400, giving "90 minutes ago". Then minutes is 90, which
    ''' is at least 60, so hours = 1 gives "1 hour ago". Hours stays below 24, so that text is kept.
    ''' </summary>
    Public Sub GetPostedDay(ByVal CreatedDate As String)
        date1 = CreatedDate
        ' Both dates are passed to DateDiff as strings, built and parsed with the current culture.
        ' CreatedDate must therefore be in a form CDate and DateDiff can read back.
        date2 = Convert.ToString(DateTime.Now)
        post_date = CDate(CreatedDate)

        ' Each VB DateDiff interval counts boundaries crossed, not elapsed whole units. "d" counts
        ' midnights and "m" counts month changes, so neighbouring units can disagree slightly.
        seconds = DateDiff("s", date1, date2)                 'Date1 and Date2 are the two comparision dates
        hours = DateDiff("h", date1, date2)
        minutes = DateDiff("n", date1, date2)
        months = DateDiff("m", date1, date2)
        years = DateDiff("yyyy", date1, date2)
        weeks = DateDiff("ww", date1, date2)
        days = DateDiff("d", date1, date2)


        If seconds >= 60 Then
            posttime = Convert.ToString(minutes) & " minutes ago"
        ElseIf seconds < 60 Then
            ' A creation time later than the server's current time gives negative seconds, and is
            ' shown as "1 second ago".
            If seconds < 0 Then
                posttime = "1 second ago"
            Else
                posttime = Convert.ToString(seconds) & " seconds ago"
            End If
        End If

        If minutes >= 60 Then
            posttime = Convert.ToString(hours)
            ' Comparing the string with 1 converts it to a number, so only a count of exactly 1
            ' takes the singular word.
            If posttime = 1 Then
                posttime += " hour ago"
            Else
                posttime += " hours ago"
            End If
        End If

        If hours >= 24 Then
            ' The day count is the number of midnights crossed. Take a ticket created at 23:00 and
            ' viewed at 00:30 two days later. Hours is 25, which passes the 24 check, and days is
            ' 2, so it shows "2 days ago".
            posttime = Convert.ToString(days)
            If posttime = 1 Then
                posttime += " day ago"
            Else
                posttime += " days ago"
            End If
        End If

        '-------------------if previous days is more than 30 days then show how many month ago posted--------------
        If days > 30 Then
            ' Months counts calendar-month changes, so just over 30 days usually reads "1 month
            ' ago". It can read 2 if two month ends fall inside the span.
            posttime = Convert.ToString(months)
            If posttime = 1 Then
                posttime += " month ago"
            Else
                posttime += " months ago"
            End If
        End If
        '---------------------------if days > 365 then it shows how many years ago it is posted-------------
        If days > 365 Then
            ' Years counts year changes, so any span over 365 days reports the number of new years
            ' crossed.
            posttime = Convert.ToString(years)
            If posttime = 1 Then
                posttime += " year ago"
            Else
                posttime += " years ago"
            End If
        End If

        ' Tickets from this year and more than 7 midnights old get "MMM dd". Tickets from another
        ' year get dd/MM/yy. Recent ones from this year get weekday, 12-hour time and AM/PM. All
        ' are formatted with the invariant culture.
        If days > 7 And post_date.Year = Date.Now.Year Then
            postday = post_date.ToString("MMM dd", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf post_date.Year <> Date.Now.Year Then
            postday = post_date.ToString("dd/MM/yy", System.Globalization.CultureInfo.InvariantCulture)
        Else
            postday = post_date.ToString("ddd,hh:mm,tt", System.Globalization.CultureInfo.InvariantCulture)
        End If

    End Sub

    ''' <summary>
    ''' DBNull becomes an empty string. Text whose trimmed length exceeds _len is cut to its first
    ''' _len characters; the cut uses the untrimmed text, so leading spaces count. For example, a
    ''' 40-character name with _len 30 returns its first 30 characters. Shorter values are returned
    ''' unchanged.
    ''' </summary>
    Protected Function TrimString(ByVal Val As Object, ByVal _len As Integer) As String
        If IsDBNull(Val) Then
            Return ("")
        Else
            If Val.ToString.Trim.Length > _len Then
                Return (Val.ToString.Substring(0, _len))
            Else
                Return Val
            End If
        End If
    End Function

    ''' <summary>
    ''' "My" limits the tickets to the session user code and "All" applies no user. Any other value,
    ''' including the empty default, clears the container and returns, so the list appears only
    ''' after a menu is chosen. The HTML is built in full and assigned once. On an exception it is
    ''' logged, the container is not assigned and an error popup is shown.
    ''' </summary>
    Private Sub LoadTickets(ByVal tktType As String, Optional ByVal filter As String = "")
        Dim objMenuBl As New MenuBLL
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder
        Dim assignType As String
        Dim assignTo As Object
        Dim assignToVal As String
        Dim str1 As String
        Dim SearchVisitTime As String

        Dim ObjPAssessBLL As New PAssessmentBLL
        Dim pType As String = ""
        Dim patSlno As Object = New Object
        Dim tktUserIntials As String = ""
        Dim PTAge As String = ""
        Dim count As Integer = 0
        Dim TktStatus As String
        Dim bedInfo As String
        Dim priority As String
        Dim agentName As String
        Dim tktCreatedTime As String
        Dim pTitleImg As String
        Dim patType As String
        Dim sbString As New System.Text.StringBuilder
        Dim prioritystatus As String = ""
        Dim ptNo As String = ""

        Try
            If tktType = "My" Then
                dt = New CrmBLL().GetTicketDetails(Session("UserCode"), "", filter)
            ElseIf tktType = "All" Then
                dt = New CrmBLL().GetTicketDetails("", "", filter)
            Else
                dt = New DataTable
                MainContainer.InnerHtml = ""
                Exit Sub
            End If
            If IsNothing(dt) = False AndAlso dt.Rows.Count > 0 Then
                ' The heading table sits outside the second div, which is the one given
                ' overflow-y:auto. The column titles therefore stay put while the ticket rows
                ' scroll beneath them.
                sb.AppendLine("<div style='width:99%;margin-top: -3%;    height: 486px;'>")

                sb.AppendLine("<table  style='width: 99%; margin-left: 13px; margin-bottom: 2px; background-color: #8C4650; margin-top: 9px; color: white;'>")
                sb.AppendLine("<thead style='text-align: left;'>")
                sb.AppendLine("<tr style='border-bottom:1px solid black;'>")
                sb.AppendLine("<th style='width: 4%;text-align: center;'>")
                sb.AppendLine("Sl #")
                sb.AppendLine("</th>")
                sb.AppendLine("<th>")
                sb.AppendLine("Subject")
                sb.AppendLine("</th>")
                sb.AppendLine("<th style='width: 30%;'>")
                sb.AppendLine("Sectors")
                sb.AppendLine("</th>")
                sb.AppendLine("<th style='width: 25%;'>")
                sb.AppendLine("Status")
                sb.AppendLine("</th>")
                sb.AppendLine("</thead>")
                sb.AppendLine("</tr>")
                sb.AppendLine("</table>")
                sb.AppendLine("<div  style='width:100%;overflow-y:auto;margin-top: 0%;    height: 486px;'>")
                For i As Integer = 0 To dt.Rows.Count - 1
                    PTAge = ""
                    tktUserIntials = ""
                    ' The displayed serial starts at 1 for each rendering and does not depend on
                    ' CT_SLNO.
                    count = count + 1
                    sb.AppendLine("<div class='divTktOuter'>")
                    sb.AppendLine("<table id='tblTickets'  class='tktTable'>")
                    sb.AppendLine("<tr >")

                    sb.AppendLine("<td class='tktTdSlNo'>")
                    sb.AppendLine(count.ToString)
                    sb.AppendLine("</td>")

                    sb.AppendLine("<td colspan='3' class='tktTdSub' style='width:40%'>")
                    If IsDBNull(dt.Rows(i).Item("TSC_SUBJECT")) = False Then

                        ' The full subject goes in the title attribute for hovering. The visible
                        ' text is cut to 68 characters, proper-cased and then HTML-encoded.
                        sb.AppendLine("<span title='" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(i).Item("TSC_SUBJECT"))) & "'>")
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(TrimString(dt.Rows(i).Item("TSC_SUBJECT"), 68), VbStrConv.ProperCase)))
                        sb.AppendLine("</span>")
                    End If
                    sb.AppendLine("</td>")
                    sb.AppendLine("<td style='width: 30%;' class='tktTdSub'>")
                    ' The group and subgroup are joined as "Group ->Subgroup". With only a
                    ' subgroup the text starts with " ->". The text is written after the spans,
                    ' not inside them.
                    assignToVal = ""
                    If IsDBNull(dt.Rows(i).Item("GRC_DESC")) = False Then
                        sb.AppendLine("<span>")
                        assignToVal = dt.Rows(i).Item("GRC_DESC")
                        sb.AppendLine("</span>")
                    End If
                    If IsDBNull(dt.Rows(i).Item("SGC_DESC")) = False Then
                        sb.AppendLine("<span>")
                        assignToVal = assignToVal & " ->" & dt.Rows(i).Item("SGC_DESC")
                        sb.AppendLine("</span>")
                    End If

                    sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(assignToVal, VbStrConv.ProperCase)))

                    ' The Pickup button is emitted only when no agent is set on the ticket. It
                    ' starts hidden, and it carries the ticket number in data-ctslno for client
                    ' script.
                    If (tktType = "All" Or tktType = "My") AndAlso IsDBNull(dt.Rows(i).Item("CTC_AGENTUSCODE")) Then
                        sb.AppendLine("<input data-ctslno='" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(i).Item("CT_SLNO"))) & "' id='btnPickup' type='button' value='Pickup' style='display:none;'  class='NewButton' />")
                    End If
                    sb.AppendLine("<input id='hdnTktSlNo' type='hidden' value='" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(i).Item("CT_SLNO"))) & "' />")
                    sb.AppendLine("</td>")
                    sb.AppendLine("<td style='width: 25%;'>")
                    If IsDBNull(dt.Rows(i).Item("TSC_STATUS")) = False Then
                        ' The span class comes from the status code: OPN, PDG or RLD. Any other
                        ' code gets no styled span before the status text.
                        If Trim(dt.Rows(i).Item("TSC_ID")) = "OPN" Then
                            sb.AppendLine("<span class='tktStatusOpen'>")
                        ElseIf Trim(dt.Rows(i).Item("TSC_ID")) = "PDG" Then
                            sb.AppendLine("<span class='tktStatusPending'>")
                        ElseIf Trim(dt.Rows(i).Item("TSC_ID")) = "RLD" Then
                            sb.AppendLine("<span class='tktStatusResolved'>")
                        End If
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(dt.Rows(i).Item("TSC_STATUS"), VbStrConv.ProperCase)))
                        sb.AppendLine("</span>")
                    End If
                    sb.AppendLine("</td>")
                    sb.AppendLine("</tr>")

                    sb.AppendLine("<tr>")
                    sb.AppendLine("<td rowspan='2'>")
                    If IsDBNull(dt.Rows(i).Item("AGENTNAME")) = False Then
                        ' The agent mark is the first character of the trimmed name. A name that
                        ' is blank after trimming makes Substring throw. The outer handler then
                        ' discards the whole list and shows the error popup.
                        tktUserIntials = Trim(dt.Rows(i).Item("AGENTNAME"))
                        tktUserIntials = tktUserIntials.Substring(0, 1)
                        sb.AppendLine("<label class='tktTdAgent'>")
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(tktUserIntials, VbStrConv.ProperCase)))
                        sb.AppendLine("</lable>")
                    End If

                    sb.AppendLine("</td>")

                    sb.AppendLine("<td style='width:20%'>From&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("CTC_NAME")) = False Then
                        sb.AppendLine("<span class='ellipses' title='" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(i).Item("CTC_NAME"))) & "'>")
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(TrimString(dt.Rows(i).Item("CTC_NAME"), 30), VbStrConv.ProperCase)))
                        sb.AppendLine("</span>")
                    End If
                    sb.AppendLine("</td>")

                    sb.AppendLine("<td style='width:10%' >")
                    If IsDBNull(dt.Rows(i).Item("CTC_GENDER")) = False Then
                        ' Any non-null gender other than "M" is shown as Female.
                        If dt.Rows(i).Item("CTC_GENDER") = "M" Then
                            sb.AppendLine("Male")
                        Else
                            sb.AppendLine("Female")
                        End If
                    End If

                    ' Non-null, non-zero age parts are joined with spaces. For example, 5 years, 3
                    ' months and 0 days gives "5Y 3M", which is printed after a slash as "/5Y 3M".
                    ' PTAge is reset at the start of each row.
                    If IsDBNull(dt.Rows(i).Item("CTN_YEARAGE")) = False AndAlso dt.Rows(i).Item("CTN_YEARAGE") <> 0 Then
                        If PTAge <> "" Then
                            PTAge = PTAge + " /  "
                        End If
                        PTAge = PTAge & dt.Rows(i).Item("CTN_YEARAGE") & "Y"
                    End If
                    If IsDBNull(dt.Rows(i).Item("CTN_MONTHAGE")) = False AndAlso dt.Rows(i).Item("CTN_MONTHAGE") <> 0 Then
                        If PTAge <> "" Then
                            PTAge = PTAge + " "
                        End If
                        PTAge = PTAge & dt.Rows(i).Item("CTN_MONTHAGE") & "M"
                    End If
                    If IsDBNull(dt.Rows(i).Item("CTN_DAYAGE")) = False AndAlso dt.Rows(i).Item("CTN_DAYAGE") <> 0 Then
                        If PTAge <> "" Then
                            PTAge = PTAge + " "
                        End If
                        PTAge = PTAge & dt.Rows(i).Item("CTN_DAYAGE") & "D"

                    End If
                    sb.AppendLine("/" & System.Web.HttpUtility.HtmlEncode(PTAge))


                    sb.AppendLine("</td>")
                    sb.AppendLine("<td style='width:10%'>")
                    sb.AppendLine("<span class='TicketNoList'>")
                    sb.AppendLine(System.Web.HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(i).Item("CT_SLNO"))))
                    sb.AppendLine("</span>")
                    sb.AppendLine("</td>")
                    sb.AppendLine("<td >Type&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("PFC_OPTION")) = False Then

                        sb.AppendLine("<span class='tktTdColor'>")
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(dt.Rows(i).Item("PFC_OPTION"), VbStrConv.ProperCase)))
                        sb.AppendLine("</span>")
                    End If
                    If tktType = "All" Or tktType = "My" Then
                        sb.AppendLine("<input data-ctslno='" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(i).Item("CT_SLNO"))) & "' id='btnEdit' type='button' value='Edit' style='display:none;'  class='NewButton' />")
                    End If
                    sb.AppendLine("</td>")
                    sb.AppendLine("<td >Priority&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("CPC_PRIORITY")) = False Then

                        sb.AppendLine("<span class='tktTdColor' style='font-weight: bold;'>")

                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(dt.Rows(i).Item("CPC_PRIORITY"), VbStrConv.ProperCase)))
                        sb.AppendLine("</span>")
                    End If

                    sb.AppendLine("</td>")
                    sb.AppendLine("</tr>")

                    sb.AppendLine("<tr>")

                    sb.AppendLine("<td style='width:20%'>Patient#&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("PT_NO")) = False Then

                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(dt.Rows(i).Item("PT_NO"), VbStrConv.Uppercase)))
                    End If

                    sb.AppendLine("</td>")

                    sb.AppendLine("<td style='width:10%'>Mob&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("CTC_MOBILE")) = False Then
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(dt.Rows(i).Item("CTC_MOBILE"), VbStrConv.ProperCase)))

                    End If
                    sb.AppendLine("</td>")


                    '----- code for IP/OP Status ----

                    sb.AppendLine("<td style='width:10%'>Patient Type&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("PT_NO")) = False Then
                        ' An IP lookup result comes first. Only without one is a visit key looked
                        ' up, and a non-empty key shows OP. With neither, or no patient number,
                        ' the cell stays blank. Each row with a patient number can cost two extra
                        ' lookups.
                        ptNo = New CrmBLL().GetIPPatient(Trim(dt.Rows(i).Item("PT_NO")))
                        If ptNo <> "" Then
                            sb.AppendLine("IP")
                        Else
                            Dim vkey As String = New CrmBLL().GetVisitKey(Trim(dt.Rows(i).Item("PT_NO")), Nothing)
                            If vkey <> "" Then
                                sb.AppendLine("OP")
                            End If
                        End If
                    End If
                    sb.AppendLine("</td>")

                    '--- Code to get Posted Time --------

                    sb.AppendLine("<td>Created&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("TSD_DATE")) = False Then
                        sb.AppendLine("<span>")
                        ' The database value is passed to GetPostedDay as a string, and posttime
                        ' is read straight after, before the next row overwrites it. The text is
                        ' built only from numbers and fixed words.
                        GetPostedDay(dt.Rows(i).Item("TSD_DATE"))
                        sb.AppendLine(StrConv(posttime, VbStrConv.ProperCase))
                        sb.AppendLine("<span>")
                    End If

                    ' The Close button is emitted only in the All view, and it starts hidden.
                    If tktType = "All" Then
                        sb.AppendLine("<input id='btnClose' type='button' value='Close' style='display:none;'  class='NewButton' />")
                    End If
                    sb.AppendLine("</td>")

                    sb.AppendLine("<td>Agent&nbsp;:&nbsp;")
                    If IsDBNull(dt.Rows(i).Item("AGENTNAME")) = False Then
                        sb.AppendLine("<span class='tktTdColor' style='font-weight: bold;'>")
                        sb.AppendLine(System.Web.HttpUtility.HtmlEncode(StrConv(dt.Rows(i).Item("AGENTNAME"), VbStrConv.ProperCase)))
                        sb.AppendLine("<span>")
                    End If

                    sb.AppendLine("</td>")
                    sb.AppendLine("</tr>")
                    sb.AppendLine("</table>")
                    sb.AppendLine("</div>")
                Next
                sb.AppendLine("</div>")
                sb.AppendLine("</div>")

                MainContainer.InnerHtml = sb.ToString
            Else
                MainContainer.InnerHtml = ""
            End If
        Catch ex As Exception
            Dim logGenFun As New GenFunction
            logGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Unable to load the tickets');", False)
        End Try
    End Sub


    ''' <summary>
    ''' Fetches the session user's menu rights and adds a link for each ticket menu found, always in
    ''' the order My, All, New. With no rows, DivMenu keeps its markup. Exceptions, including a null
    ''' table, are only logged.
    ''' </summary>
    Private Sub LoadTicketSubMenu()
        Dim objMenuBl As New MenuBLL
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder
        Dim aptmntClass As String = ""
        Try
            dt = objMenuBl.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "CM", "E", "")
            If dt.Rows.Count > 0 Then
                Dim MenuDefault As String = ""
                sb.AppendLine("<ul>")
                ' DataTable.Select with this filter returns the matching menu rows. Any match
                ' means the user may see that menu.
                If dt.Select("CMENU_UNIQUEID='CRM_MYTICKETS'").Count > 0 Then
                    sb.AppendLine(" <li><a href='' id='MenuMyTickets' data-menugroup=''>My Tickets</a></li>")
                End If
                If dt.Select("CMENU_UNIQUEID='CRM_ALLTICKETS'").Count > 0 Then

                    sb.AppendLine(" <li><a href='' id='MenuAll' data-menugroup='MenuAll' data-index='0'>All Tickets</a></li>")
                End If
                If dt.Select("CMENU_UNIQUEID='CRM_NEWTICKETS'").Count > 0 Then
                    sb.AppendLine("<li><a href='CRMNewTicket.aspx' id='MenuNewTickets' data-menugroup='' class='newTicket' data-index='0'>New Ticket</a></li>")
                End If
                sb.AppendLine("</ul>")
                DivMenu.InnerHtml = sb.ToString
            End If
        Catch ex As Exception
            Dim logGenFun As New GenFunction
            logGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Like btnTempLoadMenu, it checks that both dates parse. It also rejects a From date after the
    ''' To date before any filter is built, while equal dates are allowed. The menu type is read
    ''' only after validation passes.
    ''' </summary>
    Protected Sub BTNSearchtkt_ServerClick(sender As Object, e As EventArgs) Handles BTNSearchtkt.ServerClick
        Dim fromDate As Date
        Dim toDate As Date

        Dim filter As String = ""

        Dim ticketType As String

        If _genFun.ConvertToDate(txtFrom.Value.Trim(), fromDate, "dd/MM/yyyy") = False Then
            _genFun.RunScript(Me, "ShowError('Warning','Invalid From date');", False)
            Exit Sub
        End If

        If _genFun.ConvertToDate(txtToDate.Value.Trim(), toDate, "dd/MM/yyyy") = False Then
            _genFun.RunScript(Me, "ShowError('Warning','Invalid To date');", False)
            Exit Sub
        Else
            If fromDate > toDate Then
                _genFun.RunScript(Me, "ShowError('Warning','From Date cannot be greater than To Date');", False)
                Exit Sub
            End If

        End If


        filter = " AND  CRMTICKETS.TSD_DATE>=to_date( '" & fromDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 00:00:00','dd/MM/yyyy hh24:mi:ss')"
        filter &= " AND CRMTICKETS.TSD_DATE<=to_date( '" & toDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 23:59:59','dd/MM/yyyy hh24:mi:ss')  "
        If ddlStatus.SelectedIndex <> 0 Then
            filter &= "AND CRMTICKETS.TSC_ID='" & ddlStatus.SelectedValue.Trim().Replace("'", "''") & "' "
        End If

        ticketType = hdnTktMenu.Value
        LoadTickets(ticketType, filter)
        _genFun.RunScript(Me, " setSelected(); ", True)
    End Sub

End Class
