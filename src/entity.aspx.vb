' Renders HTML fragments that describe map entities, chosen by the entitynum, mslink and mapid
' query values. Render reads those values and passes them to fir, which writes only when entitynum
' is 7. The other methods follow the same pattern for airports, navigation points, control areas,
' holding areas and restricted areas, or return comma-joined codes instead of HTML. Each method
' opens its own ADODB connection from the Session credentials and runs a first query over the
' mslink list. It then runs a lookup for each row and writes the result straight to Response.
' SqlList and SqlText filter request values before they are placed in SQL text.
Imports System.Web.UI

Namespace ASP
Public Class report_fir_aspx
    Inherits Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal. Joining with ""
    ''' first turns Nothing into an empty string. Example: O'Hare becomes O''Hare.
    ''' </summary>
    Private Function SqlText(ByVal value) As String
        SqlText = CStr(value & "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Walks the value one character at a time and keeps only digits, commas, spaces and hyphens,
    ''' so the result can go straight into an SQL IN list. Example: "12, 34x;5" yields "12, 345". An
    ''' empty or null value gives an empty string, and the IN list is then empty.
    ''' </summary>
    Private Function SqlList(ByVal value) As String
        Dim s As String = value & ""
        Dim ch As String
        Dim k As Integer
        SqlList = ""
        For k = 1 To Len(s)
            ch = Mid(s, k, 1)
            If (ch >= "0" And ch <= "9") Or ch = "," Or ch = " " Or ch = "-" Then
                SqlList = SqlList & ch
            End If
        Next
    End Function

    ''' <summary>
    ''' Prepares the response for Chinese text and immediate expiry, hands the three query values to
    ''' fir, and finally writes the closing body and html tags through the writer.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' GB2312 is the encoding the Chinese labels written by every method are sent in.
        ResponseEncoding = "gb2312"
        ' Expires = 0 marks the page as already expired, so the browser requests it again rather
        ' than showing a cached entity table.
        Response.Expires = 0
        Dim mslink, entitynum, mapid
        mslink = Request.QueryString("mslink")
        entitynum = Request.QueryString("entitynum")
        mapid = Request.QueryString("mapid")
        ' Arguments go in entitynum, mslink, mapid order, which matches the signatures of all the
        ' entity methods.
        fir(entitynum, mslink, mapid)
        writer.Write(vbCrLf & "</body>" & vbCrLf & "</html>")
    End Sub

    ''' <summary>
    ''' Writes one information table per airport matched by mslink and mapid. It needs entitynum 4
    ''' and a raw mslink query string longer than four characters, counted before SqlList filters
    ''' it: "12345" passes while "1,23" does not. Each mslink_airport row is matched to
    ''' airport_basic_data through its airport_id, and a row with no basic record writes nothing.
    ''' </summary>
    Function airport(ByVal entitynum, ByVal mslink, ByVal mapid)
        If entitynum = 4 And Len(Request.QueryString("mslink")) > 4 Then
            Dim objConn, rs, strsql, j, ii, i, places, html, intl

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))
            strsql = "select * from mslink_airport where mslink in (" + SqlList(mslink) + ") and mapid = '" + SqlText(mapid) + "'"
            rs = objConn.Execute(strsql)
            While Not rs.eof
                places = rs.Fields("airport_id").value
                ' places comes from the previous result set and is put inside the quoted literal
                ' as it stands.
                strsql = "select * from airport_basic_data where airport_id = '" & places & "'"
                ii = objConn.Execute(strsql)
                If Not ii.eof Then
                    'Available items
                    Response.Write("<table><td>" & "<font color = #CC6600>" & "机场信息" & "</font></td></table>")
                    Response.Write("<table border = 1>")
                    Response.Write("<td>机场名称：" + ii.Fields("name").value + "&nbsp;" + "</td>")
                    Response.Write("<td>机场类型：" + ii.Fields("type").value + "&nbsp;" + "</td>")
                    ' intl starts empty for each airport, so a value other than "1" or "0", or
                    ' null, shows nothing.
                    intl = ""
                    If ii.Fields("is_international").value & "" = "1" Then
                        intl = "是"
                    ElseIf ii.Fields("is_international").value & "" = "0" Then
                        intl = "否"
                    End If
                    Response.Write("<td>国际机场：" + intl + "&nbsp;" + "</td>")

                    ' The runway counter restarts for each airport, so runways are numbered from 0
                    ' within each airport's sub-table.
                    i = 0
                    ' Runway length comes from physical_runway and bearing from airport_overview,
                    ' joined on airport_id. Distinct drops repeated length and bearing pairs that
                    ' the join would produce.
                    strsql = "select distinct a.length,b.brg from physical_runway a,airport_overview b where a.airport_id = b.airport_id and a.airport_id = '" & places & "'"
                    j = objConn.Execute(strsql)
                    html = "<table><td>" & "序号" & "</td><td>" & "跑道长度" & "</td><td>" & "跑道磁向" & "</td>"
                    While Not j.eof
                        html = html + "<tr><td>" + CStr(i) + "&nbsp;" + "</td><td>" + CStr(j.Fields(0).value) + "&nbsp;" + "</td><td>" + j.Fields(1).value + "&nbsp;" + "</td>"
                        j.MoveNext
                        i = i + 1
                    End While
                    html = html + "</table>"
                    ' The runway sub-table sits in a cell spanning three rows. The first row
                    ' therefore has four cells, and the two rows after it have three cells each
                    ' beside the runway cell.
                    Response.Write("<td rowspan=3>" + html + "&nbsp;" + "</td><tr>")
                    Response.Write("<td>机场四字码：" + ii.Fields("identifier").value + "&nbsp;" + "</td>")
                    ' Magnetic variation joins the E_OR_W letter from airport_basic_data with
                    ' mgvar from the mslink_airport row still current in rs. For example, E_OR_W
                    ' "W" and mgvar 3 shows W3.
                    Response.Write("<td>机场磁差：" + ii.Fields("E_OR_W").value + CStr(rs.Fields("mgvar").value) + "&nbsp;" + "</td>")
                    Response.Write("<td>机场纬度：N" + ii.Fields("latitude").value + "&nbsp;" + "</td><tr>")
                    Response.Write("<td>机场三字码：" + ii.Fields("code3").value + "&nbsp;" + "</td>")
                    Response.Write("<td>机场标高：" & CStr(ii.Fields("elevation").value) & "&nbsp;" & "</td>")
                    Response.Write("<td>机场经度：E" + ii.Fields("longitude").value + "&nbsp;" + "</td>")
                    Response.Write("</table>" + vbCrLf)
                End If
                rs.movenext
            End While
            objConn.close
        End If
    End Function

    ''' <summary>
    ''' Returns the identifiers of the airports matched by mslinkplus and mapid as one comma-joined
    ''' string. It returns an empty string when entitynum is not 4, when the raw mslinkplus query
    ''' value has four characters or fewer, or when no row matches.
    ''' </summary>
    Function codes_airport(ByVal entitynum, ByVal mslinkplus, ByVal mapid) As String
        codes_airport = ""

        If entitynum = 4 And Len(Request.QueryString("mslinkplus")) > 4 Then
            Dim objConn, rs, strsql, ii, places

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))
            ' The sort column and direction come from Session DIRECT_AIRLINE and ASC_DESC and are
            ' placed in the order by clause as they are. They decide the order of the returned
            ' codes.
            strsql = "select * from mslink_airport where mslink in (" + SqlList(mslinkplus) + ") and mapid = '" + SqlText(mapid) + "' order by " + Session("DIRECT_AIRLINE") + " " + Session("ASC_DESC")
            rs = objConn.Execute(strsql)
            While Not rs.eof
                places = rs.Fields("airport_id").value
                strsql = "select * from airport_basic_data where airport_id = '" & places & "'"
                ii = objConn.Execute(strsql)
                If Not ii.eof Then
                    ' A comma follows every identifier, including the last one. The block after
                    ' the If removes that final comma.
                    codes_airport = codes_airport + ii.Fields("identifier").value + ","
                End If
                rs.movenext
            End While
            objConn.close
        End If

        ' Strips the final comma: "AAAA,BBBB," becomes "AAAA,BBBB". A length of zero or one means
        ' nothing or only a lone comma was collected, and the result is empty.
        If Len(codes_airport) > 1 Then
            codes_airport = Mid(codes_airport, 1, Len(codes_airport) - 1)
        Else
            codes_airport = ""
        End If
    End Function

    ''' <summary>
    ''' Writes a table for each navigation point matched by mslink and mapid. It needs entitynum 10,
    ''' 11 or 12 and a raw mslink query value longer than four characters. The source table is
    ''' looked up in mscatalog by entitynum. One of three branches then reads the point row and its
    ''' is_forced_report code from airway_point.
    ''' </summary>
    Function navid(ByVal entitynum, ByVal mslink, ByVal mapid)
        If (entitynum = 10 Or entitynum = 11 Or entitynum = 12) And Len(Request.QueryString("mslink")) > 4 Then
            Dim objConn, rs, strsql, ii
            Dim navTable
            Dim latitude, longitude, nav_id, nav_name, nav_code, frequence, chcode, ranges, chnel

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))
            strsql = "select * from mscatalog where entitynum = '" + entitynum + "'"
            rs = objConn.Execute(strsql)
            If Not rs.eof Then
                navTable = rs.Fields("tablename").value
            End If
            ' Catalog names ending in _note are swapped for the mslink tables that hold the point
            ' data. Any other name is queried as it stands. In that case none of the three
            ' branches below matches, so nothing is written for those rows.
            If navTable = "ndb_note" Then
                navTable = "mslink_pure_ndb"
            End If
            If navTable = "vor_note" Then
                navTable = "mslink_vor_dme"
            End If
            If navTable = "report_point_note" Then
                navTable = "mslink_pure_report_point"
            End If
            strsql = "select * from " + navTable + " where mslink in (" + SqlList(mslink) + ") and mapid = '" + SqlText(mapid) + "'"
            rs = objConn.Execute(strsql)
            While Not rs.eof
                ' airway_point_id links each row to airway_point, which every branch queries for
                ' the reporting code.
                nav_id = rs.Fields("airway_point_id").value

                If navTable = "mslink_pure_ndb" Then
                    nav_name = rs.fields("name").value
                    latitude = rs.fields("latitude").value
                    nav_code = rs.fields("identifier").value
                    frequence = rs.fields("frequence").value
                    longitude = rs.fields("longitude").value

                    ' ranges is declared outside the loop and is reset only when airway_point
                    ' returns a row. A point with no airway_point row therefore shows the previous
                    ' point's value. Codes 1 to 4 become labels saying whether reporting is
                    ' compulsory at high and at low altitude. Any other code, or null, is written
                    ' as stored.
                    strsql = "select is_forced_report from airway_point where airway_point_id = '" & nav_id & "'"
                    ii = objConn.Execute(strsql)

                    If Not ii.eof Then
                        ranges = ii.Fields("is_forced_report").value
                        If ranges IsNot DBNull.Value Then
                            ' Separate Ifs rather than ElseIf still give a single label. After a
                            ' match, the value is Chinese text that no later code string equals.
                            If ranges = "1" Then
                                ranges = "高空强制，低空强制"
                            End If
                            If ranges = "2" Then
                                ranges = "高空强制，低空非强制"
                            End If
                            If ranges = "3" Then
                                ranges = "高空非强制，低空非强制"
                            End If

                            If ranges = "4" Then
                                ranges = "高空非强制，低空强制"
                            End If
                        End If
                    End If
                    ' Each NDB gets a heading and a two-row table. Name, reporting type and
                    ' latitude go in the first row; call sign, frequency and longitude go in the
                    ' second.
                    Response.Write("<table><td>" & "<font color = #CC6600>" & "航路点信息--NDB" & "</font></td></table>")
                    Response.Write("<table border = 1>")
                    Response.Write("<tr><td>名称：" + nav_name + "&nbsp;" + "</td>")
                    Response.Write("<td>报告点类型：" + ranges + "&nbsp;" + "</td>")
                    Response.Write("<td>纬度：N" + latitude + "&nbsp;" + "</td><tr>")
                    Response.Write("<td>呼号：" + nav_code + "&nbsp;" + "</td>")
                    Response.Write("<td>频率：" + frequence + "&nbsp;" + "</td>")
                    Response.Write("<td>经度：E" + longitude + "&nbsp;" + "</td>")

                    Response.Write("</table>")
                End If

                If navTable = "mslink_vor_dme" Then
                    nav_name = rs.fields("name").value
                    latitude = rs.fields("latitude").value
                    nav_code = rs.fields("identifier").value
                    frequence = rs.fields("frequence").value
                    longitude = rs.fields("longitude").value

                    ' A null DME channel becomes an empty string before it reaches the table cell.
                    If rs.fields("chnel").value IsNot DBNull.Value Then
                        chnel = rs.fields("chnel").value
                    Else
                        chnel = ""

                    End If
                    ' chcode is read without a null check and is joined with +, unlike chnel.
                    chcode = rs.fields("chcode").value
                    strsql = "select is_forced_report from airway_point where airway_point_id = '" & nav_id & "'"
                    ii = objConn.Execute(strsql)

                    If Not ii.eof Then
                        ranges = ii.Fields("is_forced_report").value
                        If ranges IsNot DBNull.Value Then
                            If ranges = "1" Then
                                ranges = "高空强制，低空强制"
                            End If
                            If ranges = "2" Then
                                ranges = "高空强制，低空非强制"
                            End If
                            If ranges = "3" Then
                                ranges = "高空非强制，低空非强制"
                            End If

                            If ranges = "4" Then
                                ranges = "高空非强制，低空强制"
                            End If
                        End If
                    End If
                    ' The VOR/DME table adds the DME channel to the first row and the channel code
                    ' to the second, giving four cells per row.
                    Response.Write("<table><td>" & "<font color = #CC6600>" & "航路点信息--VOR/DME" & "</font></td></table>")
                    Response.Write("<table border = 1>")
                    Response.Write("<tr><td>名称：" + nav_name + "&nbsp;" + "</td>")
                    Response.Write("<td>报告点类型：" + ranges + "&nbsp;" + "</td>")
                    Response.Write("<td>纬度：N" + latitude + "&nbsp;" + "</td>")
                    Response.Write("<td>DME波道：" & chnel & "&nbsp;" & "</td><tr>")
                    Response.Write("<td>呼号：" + nav_code + "&nbsp;" + "</td>")
                    Response.Write("<td>频率：" + frequence + "&nbsp;" + "</td>")
                    Response.Write("<td>经度：E" + longitude + "&nbsp;" + "</td>")
                    Response.Write("<td>频道代码：" + chcode + "&nbsp;" + "</td>")

                    Response.Write("</table>")
                End If

                If navTable = "mslink_pure_report_point" Then
                    ' Report points have no identifier, frequency or channel, so this branch reads
                    ' only name and coordinates. Its table holds four cells over two rows.
                    nav_name = rs.fields("name").value
                    latitude = rs.fields("latitude").value
                    longitude = rs.fields("longitude").value
                    strsql = "select is_forced_report from airway_point where airway_point_id = '" & nav_id & "'"
                    ii = objConn.Execute(strsql)

                    If Not ii.eof Then
                        ranges = ii.Fields("is_forced_report").value
                        If ranges IsNot DBNull.Value Then
                            If ranges = "1" Then
                                ranges = "高空强制，低空强制"
                            End If
                            If ranges = "2" Then
                                ranges = "高空强制，低空非强制"
                            End If
                            If ranges = "3" Then
                                ranges = "高空非强制，低空非强制"
                            End If

                            If ranges = "4" Then
                                ranges = "高空非强制，低空强制"
                            End If
                        End If
                    End If
                    Response.Write("<table><td>" & "<font color = #CC6600>" & "航路点信息--报告点" & "</font></td></table>")
                    Response.Write("<table border = 1>")
                    Response.Write("<tr><td>名称：" + nav_name + "&nbsp;" + "</td>")
                    Response.Write("<td>纬度：N" + latitude + "&nbsp;" + "</td><tr>")
                    Response.Write("<td>报告点类型：" + ranges + "&nbsp;" + "</td>")
                    Response.Write("<td>经度：E" + longitude + "&nbsp;" + "</td>")

                    Response.Write("</table>")
                End If

                rs.movenext
            End While
            objConn.close
        End If

    End Function

    ''' <summary>
    ''' Writes one boundary table per flight information region found through fir_index for the
    ''' mslink list, when entitynum is 7. Each region's name comes from fir and its segments from
    ''' query_fir_segment. The table shows one row per segment, with a start point and an end point.
    ''' </summary>
    Function fir(ByVal entitynum, ByVal mslink, ByVal mapid)

        ' A blank or whitespace-only mslink returns before any connection is opened.
        If Trim(mslink) = "" Then
            Exit Function
        End If

        If entitynum = 7 Then
            Dim objConn, rs, strSQL, i, ii, places, id, query_source, jj, area_name

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))
            ' The Finally block closes the connection even when a query or a field read throws
            ' partway through the loop.
            Try

            query_source = "query_fir_segment"

            strSQL = "select fir_id from fir_index where mslink in (" + SqlList(mslink) + ")"
            rs = objConn.Execute(strSQL)

            While Not rs.eof
                i = 0 'number for sec point
                id = "fir_id"
                places = rs.Fields(id).value

                strsql = "select name from fir where fir_id = '" & places & "'"
                jj = objConn.Execute(strsql)

                ' area_name is declared outside the loop. If fir has no row, the heading reuses
                ' the previous region's name, or shows none for the first region.
                If Not jj.eof Then
                    area_name = jj.Fields("name").value
                End If

                ' query_source and id are fixed strings, so this selects every segment row of the
                ' current region. Rows are numbered from 0 in the order the query returns them.
                strSQL = "select * from " + query_source + " where " + id + " = '" + CStr(places) + "'"
                ii = objConn.Execute(strSQL)

                Response.Write("<table><td>" + "<font color = #CC6600>" + area_name + "情报区边界信息" + "</font></td></table>")
                Response.Write("<table border = 1>")
                Response.Write("<td>" & "序号" & "</td>")
                Response.Write("<td>" & "起点名称" & "</td>")
                Response.Write("<td>" & "起点纬度" & "</td>")
                Response.Write("<td>" & "起点经度" & "</td>")
                Response.Write("<td>" & "终点名称" & "</td>")
                Response.Write("<td>" & "终点纬度" & "</td>")
                Response.Write("<td>" & "终点经度" & "</td>")

                While Not ii.eof
                    Response.Write("<tr><td>" & i & "&nbsp;" & "</td>")
                    Response.Write("<td>" + ii.Fields("point1_name").value + "&nbsp;" + "</td>")
                    ' Latitudes are written with an N prefix and longitudes with an E prefix, for
                    ' both start and end points.
                    Response.Write("<td>" + "N" + ii.Fields("point1_latitude").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + "E" + ii.Fields("point1_longitude").value + "&nbsp;" + "</td>")

                    Response.Write("<td>" + ii.Fields("point2_name").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + "N" + ii.Fields("point2_latitude").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + "E" + ii.Fields("point2_longitude").value + "&nbsp;" + "</td>")

                    ii.movenext
                    i = i + 1
                End While
                Response.Write("</table>")
                rs.movenext
            End While

            Finally
                objConn.close
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the fir_code of each region reached through fir_index for the mslink list,
    ''' comma-joined. A region with no fir row adds nothing. The trailing comma is removed the same
    ''' way as in codes_airport.
    ''' </summary>
    Function codes_fir(ByVal entitynum, ByVal mslink, ByVal mapid) As String
        codes_fir = ""

        If entitynum = 7 Then
            Dim objConn, rs, strSQL, places, id, jj

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))
            Try

            ' mapid is not part of this query, so the codes depend only on the mslink list.
            strSQL = "select fir_id from fir_index where mslink in (" + SqlList(mslink) + ")"
            rs = objConn.Execute(strSQL)

            While Not rs.eof
                id = "fir_id"
                places = rs.Fields(id).value

                strsql = "select name,fir_code from fir where fir_id = '" & places & "'"
                jj = objConn.Execute(strsql)

                If Not jj.eof Then
                    codes_fir = codes_fir + jj.Fields("fir_code").value + ","
                End If
                rs.movenext
            End While
            Finally
                objConn.close
            End Try
        End If

        ' "R1,R2," becomes "R1,R2". An empty or one-character string becomes empty.
        If Len(codes_fir) > 1 Then
            codes_fir = Mid(codes_fir, 1, Len(codes_fir) - 1)
        Else
            codes_fir = ""
        End If
    End Function

    ''' <summary>
    ''' Writes three tables for each area control centre found through acc_index when entitynum is
    ''' 8: boundary segments, VHF frequencies and HF frequencies. All three use the centre id read
    ''' from acc_index as places. Unlike fir, there is no blank-mslink check here.
    ''' </summary>
    Function acc(ByVal entitynum, ByVal mslink, ByVal mapid)
        If entitynum = 8 Then
            Dim objConn, rs, strSQL, i, ii, places, id, query_source, jj, area_name

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))

            query_source = "query_acc_segment"
            '管制区编号
            strSQL = "select acc_id from acc_index where mslink in (" + SqlList(mslink) + ")"
            rs = objConn.Execute(strSQL)

            While Not rs.eof
                i = 0 'number for sec point
                id = "acc_id"
                places = rs.Fields(id).value

                strsql = "select name from acc where acc_id = '" & places & "'"
                jj = objConn.Execute(strsql)

                ' As in fir, a missing acc row leaves area_name from the previous control area,
                ' and all three headings of this area use it.
                If Not jj.eof Then
                    area_name = jj.Fields("name").value
                End If


                ' Same segment query as fir, but against query_acc_segment. Coordinates below are
                ' written without the N and E prefixes that fir adds.
                strSQL = "select * from " + query_source + " where " + id + " = '" + CStr(places) + "'"
                ii = objConn.Execute(strSQL)

                Response.Write("<table><td>" + "<font color = #CC6600>" + area_name + "管制区边界信息" + "</font></td></table>")
                Response.Write("<table border = 1>")
                Response.Write("<td>" & "序号" & "</td>")
                Response.Write("<td>" & "起点名称" & "</td>")
                Response.Write("<td>" & "起点纬度" & "</td>")
                Response.Write("<td>" & "起点经度" & "</td>")
                Response.Write("<td>" & "终点名称" & "</td>")
                Response.Write("<td>" & "终点纬度" & "</td>")
                Response.Write("<td>" & "终点经度" & "</td>")

                While Not ii.eof
                    Response.Write("<tr><td>" & i & "&nbsp;" & "</td>")
                    Response.Write("<td>" + ii.Fields("point1_name").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("point1_latitude").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("point1_longitude").value + "&nbsp;" + "</td>")

                    Response.Write("<td>" + ii.Fields("point2_name").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("point2_latitude").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("point2_longitude").value + "&nbsp;" + "</td>")

                    ii.movenext
                    i = i + 1
                End While
                Response.Write("</table>")

                Response.Write("<table><td>" + "<font color = #CC6600>" + area_name + "管制区甚高频率通信信息" + "</font></td></table>")
                Response.Write("<table border = 1>")
                Response.Write("<td>区域</td>")
                Response.Write("<td>第一主频</td>")
                Response.Write("<td>第一备频</td>")
                Response.Write("<td>第一开放时间</td>")
                Response.Write("<td>第二主频</td>")
                Response.Write("<td>第二备频</td>")
                Response.Write("<td>第二开放时间</td>")
                Response.Write("<td>备注</td>")
                ' The VHF table first lists the centre's own acc_vhf rows, each labelled as the
                ' control area. Sector rows are then added under the same eight headers.
                strsql = "select * from acc_vhf where acc_id = '" & places & "'"
                ii = objConn.Execute(strsql)
                While Not ii.eof
                    Response.Write("<tr><td>" & "管制区" & "</td>")
                    Response.Write("<td>" + ii.Fields("main_fm1").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("backup_fm1").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("open_time1").value + "&nbsp;" + "</td>")

                    Response.Write("<td>" + ii.Fields("main_fm2").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("backup_fm2").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("open_time2").value + "&nbsp;" + "</td>")

                    Response.Write("<td>" + ii.Fields("remark").value + "&nbsp;" + "</td>")
                    ii.movenext
                End While

                ' Sector rows are read by column position, not by name, from select distinct *
                ' over both tables. The column order of area_control_sector_vhf and
                ' area_control_sector decides which value lands under each header, so changing
                ' either table's columns shifts these cells. Rows follow sector id order.
                strsql = "select distinct * from area_control_sector_vhf a,area_control_sector b where a.area_control_sector_id = b.area_control_sector_id and b.acc_id = '" & places & "' order by b.area_control_sector_id"
                ii = objConn.Execute(strsql)
                While Not ii.eof
                    Response.Write("<tr><td>" + ii.Fields(10).value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields(1).value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields(2).value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields(3).value + "&nbsp;" + "</td>")

                    Response.Write("<td>" + ii.Fields(4).value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields(5).value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields(6).value + "&nbsp;" + "</td>")

                    Response.Write("<td>" + ii.Fields(7).value + "&nbsp;" + "</td>")
                    ii.movenext
                End While
                ' One closing tag ends the table that holds both the centre rows and the sector
                ' rows.
                Response.Write("</table>")

                '-------------------------------High Frequency-------------------------------------------------
                Response.Write("<table><td>" + "<font color = #CC6600>" + area_name + "管制区高频率通信信息" + "</font></td></table>")
                Response.Write("<table border = 1>")
                Response.Write("<td>日频</td>")
                Response.Write("<td>夜频</td>")
                Response.Write("<td>日频开放时间</td>")
                Response.Write("<td>夜频开放时间</td>")
                Response.Write("<td>备用频率</td>")
                Response.Write("<td>备注</td>")
                ' The HF table lists every acc_hf row for the same centre under six headers, with
                ' no sector rows added.
                strsql = "select * from acc_hf where acc_id = '" & places & "'"
                ii = objConn.Execute(strsql)
                While Not ii.eof
                    Response.Write("<tr><td>" + ii.Fields("day_fm").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("night_fm").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("day_open_time").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("night_open_time").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("backup_fm").value + "&nbsp;" + "</td>")
                    Response.Write("<td>" + ii.Fields("remark").value + "&nbsp;" + "</td>")
                    ii.movenext
                End While
                Response.Write("</table>")
                ' Advancing rs here moves to the next centre only after all three of its tables
                ' are written.
                rs.movenext
            End While
            objConn.close
        End If
    End Function

    ''' <summary>
    ''' Writes a holding-area heading and table for every wait_line_note row matched by mslink and
    ''' mapid, when entitynum is 30. Each table shows the special remark linked by
    ''' airway_special_remark_id.
    ''' </summary>
    Function hold(ByVal entitynum, ByVal mslink, ByVal mapid)

        If entitynum = 30 Then
            Dim objConn, rs, strSQL, places, ii

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))

            strSQL = "select airway_special_remark_id from wait_line_note where mslink in (" + SqlList(mslink) + ") and mapid = '" + SqlText(mapid) + "'"
            rs = objConn.Execute(strSQL)

            While Not rs.eof
                places = rs.Fields("airway_special_remark_id").value

                strSQL = "select * from airway_special_remark where airway_special_remark_id = '" & CStr(places) & "'"
                ii = objConn.Execute(strSQL)

                ' The heading and table are written before the lookup is checked. A missing remark
                ' row therefore still leaves an empty bordered table.
                Response.Write("<table><td>" & "<font color = #CC6600>" & "等待空域信息" & "</font></td></table>")
                Response.Write("<table border = 1>")

                If Not ii.eof Then
                    Response.Write("<td>" + ii.Fields("special_remark").value + "&nbsp;" + "</td>")
                End If
                Response.Write("</table>")
                rs.movenext
            End While
            objConn.close
        End If

    End Function

    ''' <summary>
    ''' Writes one table per restricted area matched by mslink and mapid when entitynum is 9 and
    ''' mslink is longer than four characters. Here the length is taken from the argument itself
    ''' rather than the query string. All descriptive fields come from the mslink_boundair row; only
    ''' polygon shapes need a second query.
    ''' </summary>
    Function restrict(ByVal entitynum, ByVal mslink, ByVal mapid)
        If (entitynum = 9) And Len(mslink) > 4 Then
            Dim objConn, rs, strsql, i, ii, shape, polygonID, boundair_type
            Dim html, fir_name, range_of_height, boundair_code, scope_desc, boundair_reason, restrict_time

            objConn = CreateObject("ADODB.Connection")
            objConn.Open(Session("DATABASE_AIS"), Session("USERNAME_AIS"), Session("PASSWORD_AIS"))
            strsql = "select * from mslink_boundair where mslink in (" + SqlList(mslink) + ") and mapid = '" + SqlText(mapid) + "'"
            rs = objConn.Execute(strsql)

            While Not rs.eof
                Response.Write("<table><td>" + "<font color = #CC6600>" + rs.Fields("boundair_code").value + "限制区信息" + "</font></td></table>")
                html = "<table border = 1>"
                Response.Write(html)
                fir_name = rs.Fields("fir_name").value
                range_of_height = rs.Fields("range_of_height").value
                boundair_code = rs.Fields("boundair_code").value
                boundair_type = rs.Fields("boundair_type").value
                scope_desc = rs.Fields("scope_desc").value
                boundair_reason = rs.Fields("boundair_reason").value
                restrict_time = rs.Fields("restrict_time").value
                shape = rs.Fields("shape").value
                ' Shape codes 0, 1 and 2 become labels for circle or sector, polygon and ellipse.
                ' Null and other codes pass through unchanged.
                If shape IsNot DBNull.Value Then

                    If shape = "0" Then
                        shape = "圆/扇形"
                    End If
                    If shape = "1" Then
                        shape = "多边形"
                    End If
                    If shape = "2" Then
                        shape = "椭圆"
                    End If
                End If

                ' Type letters R, D and P become restricted, danger and prohibited labels that
                ' keep the letter in front, for example "R:" followed by the label.
                If boundair_type IsNot DBNull.Value Then
                    If boundair_type = "R" Then
                        boundair_type = "R:限制区"
                    End If
                    If boundair_type = "D" Then
                        boundair_type = "D:危险区"
                    End If
                    If boundair_type = "P" Then
                        boundair_type = "P:禁区"
                    End If
                End If

                html = "<td>" + "情报区名称：" + fir_name + "&nbsp;" + "</td>"
                html = html + "<td>" + "高度上下限：" + range_of_height + "&nbsp;" + "</td>"
                html = html + "<td>" + "边界类型：" + shape + "&nbsp;" + "</td><tr>"
                html = html + "<td>" + "限制区代码：" + boundair_code + "&nbsp;" + "</td>"
                html = html + "<td>" + "限制区类型：" + boundair_type + "&nbsp;" + "</td>"
                Response.Write(html)

                ' The polygon test compares against the label set above, so it works only after
                ' code 1 has been translated. For every other shape, scope_desc keeps the text
                ' read from the row.
                If shape = "多边形" Then
                    ' Vertices are numbered from 0. They are read from boundair_polygon through
                    ' the shape key on the mslink_boundair row.
                    i = 0
                    polygonID = rs.fields("boundair_shape_desc_pk").value
                    strsql = "select * from boundair_polygon where boundair_shape_desc_pk = '" & polygonID & "'"
                    ii = objConn.Execute(strsql)
                    scope_desc = "<table><td>" & "序号" & "</td><td>" & "纬度" & "</td><td>" & "经度" & "</td>"
                    While Not ii.eof
                        scope_desc = scope_desc + "<tr><td>" + CStr(i) + "&nbsp;" + "</td><td>" + "N" + ii.Fields("latitude").value + "&nbsp;" + "</td><td>" + "E" + ii.Fields("longitude").value + "&nbsp;" + "</td>"
                        ii.MoveNext
                        i = i + 1
                    End While
                    scope_desc = scope_desc + "</table>"
                End If
                ' The scope cell spans three rows and sits beside the second row's two cells. The
                ' reason and time rows below each span two columns, so the grid stays three
                ' columns wide.
                Response.Write("<td rowspan=3>" + scope_desc + "&nbsp;" + "</td><tr>")
                Response.Write("<td colspan=2>" + "限制原因：" + boundair_reason + "&nbsp;" + "</td><tr>")
                Response.Write("<td colspan=2>" + "限制时间：" + restrict_time + "&nbsp;" + "</td>")
                Response.Write("</table>")
                rs.movenext
            End While
            objConn.close
        End If
    End Function
End Class
End Namespace
