''' <summary>
''' Checks the page's airport, codes_airport and navid calls through CallerPage, each against rows
''' that Rows inserts and deletes again when its Using block ends. Airports supplies the shared
''' fixture: link 9401 holds airport T9, link 9402 holds T8 under "1" and T7 under "2", and only T9
''' has runways and an overview row. Each test passes its link list both in the query string and as
''' the call's argument, then inspects the HTML written or the Result kept.
''' </summary>
Public Class AirportAndNavaidTests
    ''' <summary>
    ''' The Rows is returned undisposed so that the caller's Using removes it. The last
    ''' mslink_airport value becomes the number after the variation letter: T9's "W" with 6 gives
    ''' W6, and T8's "W" with 3 gives W3.
    ''' </summary>
    Private Shared Function Airports() As Rows
        Dim db As New Rows()
        db.Add("mslink_airport", 9401, "1", "T9", 6)
        db.Add("mslink_airport", 9402, "1", "T8", 3)
        db.Add("mslink_airport", 9402, "2", "T7", 0)
        db.Add("airport_basic_data", "T9", "首都", "民用", "1", "ZBAA", "W", "400412", "PEK", 35, "1163550")
        db.Add("airport_basic_data", "T8", "虹桥", "军民合用", "0", "ZSSS", "W", "311152", "SHA", 3, "1212012")
        db.Add("airport_basic_data", "T7", "其他", "民用", "0", "ZXXX", "E", "0", "XXX", 0, "0")
        db.Add("physical_runway", "T9", 3800)
        db.Add("physical_runway", "T9", 3200)
        db.Add("airport_overview", "T9", "180")
        Return db
    End Function

    <Fact>
    Sub AirportWritesEachAirportWithItsRunways()
        Using Airports()
            Dim page As New CallerPage With {.Job = Function(p) p.airport("4", "9401,9402", "1")}
            Dim html = Run(page, "mslink=9401,9402")
            ' The fifth airport_basic_data value "1" is written as 是, and T8's "0" is written as
            ' 否.
            Assert.Contains("<td>机场名称：首都&nbsp;</td><td>机场类型：民用&nbsp;</td><td>国际机场：是&nbsp;</td>", html)
            ' Runway rows are numbered from 0. The second row only has to start with 3, so either
            ' runway order passes.
            Assert.Contains("<td>跑道磁向</td><tr><td>0&nbsp;</td>", html)
            Assert.Contains("<tr><td>1&nbsp;</td><td>3", html)
            Assert.Contains("<td>3800&nbsp;</td><td>180&nbsp;</td>", html)
            ' Latitude gets an N prefix and longitude an E prefix.
            Assert.Contains("<td>机场四字码：ZBAA&nbsp;</td><td>机场磁差：W6&nbsp;</td><td>机场纬度：N400412&nbsp;</td><tr>" &
                            "<td>机场三字码：PEK&nbsp;</td><td>机场标高：35&nbsp;</td><td>机场经度：E1163550&nbsp;</td>", html)
            Assert.Contains("<td>机场名称：虹桥&nbsp;</td><td>机场类型：军民合用&nbsp;</td><td>国际机场：否&nbsp;</td>", html)
            Assert.Contains("<td>机场磁差：W3&nbsp;</td>", html)
            ' T7, linked only under "2", is never written.
            Assert.DoesNotContain("ZXXX", html)
        End Using
    End Sub

    <Fact>
    Sub CodesAirportFollowsTheSessionsSortOrder()
        Using Airports()
            ' Result joins the four-letter codes with commas in the order the session's ASC_DESC
            ' setting gives. With the test web.config, T8's ZSSS comes first and T7's ZXXX is left
            ' out.
            Dim page As New CallerPage With {.Job = Function(p) p.codes_airport("4", "9401,9402", "1")}
            Run(page, "mslinkplus=9401,9402")
            Assert.Equal("ZSSS,ZBAA", page.Result)
        End Using
    End Sub

    ''' <summary>
    ''' Runs once per catalog entry and checks that its heading appears once per link and that the
    ''' 9501 point precedes the 9502 one. The airway_point code becomes the report point type: "1"
    ''' gives 高空强制，低空强制, "2" gives 高空强制，低空非强制, "3" gives 高空非强制，低空非强制 and "4" gives 高空非强制，低空强制. A
    ''' NULL code gives an empty cell, and so does a NULL DME channel.
    ''' </summary>
    <Theory>
    <InlineData("10", "航路点信息--NDB", "<td>报告点类型：高空强制，低空强制&nbsp;</td><td>纬度：N3001&nbsp;</td><tr><td>呼号：AB&nbsp;</td><td>频率：300&nbsp;</td><td>经度：E1201&nbsp;</td>", "<td>报告点类型：高空非强制，低空强制&nbsp;</td>")>
    <InlineData("11", "航路点信息--VOR/DME", "<td>报告点类型：高空强制，低空非强制&nbsp;</td><td>纬度：N3001&nbsp;</td><td>DME波道：82&nbsp;</td><tr><td>呼号：CD&nbsp;</td><td>频率：113.1&nbsp;</td><td>经度：E1201&nbsp;</td><td>频道代码：X&nbsp;</td>", "<td>报告点类型：&nbsp;</td><td>纬度：N3002&nbsp;</td><td>DME波道：&nbsp;</td>")>
    <InlineData("12", "航路点信息--报告点", "<tr><td>名称：甲&nbsp;</td><td>纬度：N3001&nbsp;</td><tr><td>报告点类型：高空非强制，低空非强制&nbsp;</td><td>经度：E1201&nbsp;</td>", "<tr><td>名称：乙&nbsp;</td>")>
    Sub NavidWritesEachPointOfItsCatalogTable(ByVal entitynum As String, ByVal heading As String, ByVal firstRow As String, ByVal secondRow As String)
        Using db As New Rows()
            db.Add("mscatalog", 10, "ndb_note")
            db.Add("mscatalog", 11, "vor_note")
            db.Add("mscatalog", 12, "report_point_note")
            db.Add("airway_point", "P1", "1")
            db.Add("airway_point", "P2", "4")
            db.Add("airway_point", "P3", "2")
            db.Add("airway_point", "P4", "3")
            db.Add("airway_point", "P5", Nothing)
            db.Add("mslink_pure_ndb", 9501, "1", "P1", "甲", "3001", "AB", "300", "1201")
            db.Add("mslink_pure_ndb", 9502, "1", "P2", "乙", "3002", "AC", "310", "1202")
            db.Add("mslink_vor_dme", 9501, "1", "P3", "甲", "3001", "CD", "113.1", "1201", 82, "X")
            db.Add("mslink_vor_dme", 9502, "1", "P5", "乙", "3002", "CE", "114.1", "1202", Nothing, "Y")
            db.Add("mslink_pure_report_point", 9501, "1", "P4", "甲", "3001", "1201")
            db.Add("mslink_pure_report_point", 9502, "1", "P1", "乙", "3002", "1202")
            Dim page As New CallerPage With {.Job = Function(p) p.navid(entitynum, "9501,9502", "1")}
            Dim html = Run(page, "mslink=9501,9502")
            ' Splitting on the heading yields one more piece than there are occurrences.
            Assert.Equal(2, html.Split({heading}, StringSplitOptions.None).Length - 1)
            ' Passes only if firstRow is present and starts no later than secondRow.
            Assert.InRange(html.IndexOf(firstRow), 0, html.IndexOf(secondRow))
        End Using
    End Sub

    <Theory>
    <InlineData("airport")>
    <InlineData("codes_airport")>
    <InlineData("navid")>
    Sub ShortMslinkWritesNothing(ByVal name As String)
        Using Airports()
            ' With a one-entry link list all three calls write nothing; codes_airport returns an
            ' empty string and the other two return Nothing.
            Dim page As New CallerPage With {.Job = Function(p) CallByName(p, name, CallType.Method, If(name = "navid", "10", "4"), "9401", "1")}
            Assert.Equal("", Run(page, "mslink=9401&mslinkplus=9401"))
            Assert.Equal(If(name = "codes_airport", "", Nothing), page.Result)
        End Using
    End Sub
End Class
