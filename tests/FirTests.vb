''' <summary>
''' Checks the FIR report, running ASP.report_fir_aspx itself for the HTML and CallerPage for
''' codes_fir. TwoRegions links 9101 to T1, which has two boundary segments, and 9102 to T2, which
''' has one.
''' </summary>
Public Class FirTests
    Private Shared Function TwoRegions() As Rows
        Dim db As New Rows()
        db.Add("fir_index", 9101, "T1")
        db.Add("fir_index", 9102, "T2")
        db.Add("fir", "T1", "北京", "ZBPE")
        db.Add("fir", "T2", "上海", "ZSHA")
        db.Add("query_fir_segment", "T1", "甲", "3900", "11600", "乙", "4000", "11700")
        db.Add("query_fir_segment", "T1", "乙", "4000", "11700", "丙", "4100", "11800")
        db.Add("query_fir_segment", "T2", "丁", "3100", "12100", "戊", "3200", "12200")
        Return db
    End Function

    <Fact>
    Sub PageWritesEachRegionsBoundaryNumberedFromZero()
        Using TwoRegions()
            ' Regions are written in link order. Each region's boundary rows are numbered from 0,
            ' with coordinates prefixed by N and E.
            Dim html = Run(New ASP.report_fir_aspx(), "entitynum=7&mslink=9101,9102&mapid=1")
            Dim first = html.IndexOf("<font color = #CC6600>北京情报区边界信息</font>")
            Dim second = html.IndexOf("<font color = #CC6600>上海情报区边界信息</font>")
            Assert.InRange(first, 0, second)
            Assert.Contains("<tr><td>0&nbsp;</td><td>甲&nbsp;</td><td>N3900&nbsp;</td><td>E11600&nbsp;</td><td>乙&nbsp;</td><td>N4000&nbsp;</td><td>E11700&nbsp;</td>" &
                            "<tr><td>1&nbsp;</td><td>乙&nbsp;</td>", html)
            ' Numbering restarts at 0 for the second region.
            Assert.Contains("<tr><td>0&nbsp;</td><td>丁&nbsp;</td><td>N3100&nbsp;</td>", html.Substring(second))
            Assert.EndsWith("</table>" & vbCrLf & "</body>" & vbCrLf & "</html>", html)
        End Using
    End Sub

    <Fact>
    Sub CodesFirJoinsTheLinkedRegionsCodes()
        Using TwoRegions()
            ' Result joins both regions' four-letter codes with a comma, T1's first.
            Dim page As New CallerPage With {.Job = Function(p) p.codes_fir("7", "9101,9102", "1")}
            Run(page, "")
            Assert.Equal("ZBPE,ZSHA", page.Result)
            ' A link with no fir_index row leaves an empty string rather than Nothing.
            page.Job = Function(p) p.codes_fir("7", "9199", "1")
            Run(page, "")
            Assert.Equal("", page.Result)
        End Using
    End Sub

    ''' <summary>
    ''' An empty or absent mslink, or an entitynum other than 7, leaves only the closing tags.
    ''' </summary>
    <Theory>
    <InlineData("entitynum=7&mslink=&mapid=1")>
    <InlineData("entitynum=7&mapid=1")>
    <InlineData("entitynum=8&mslink=9101&mapid=1")>
    Sub PageWritesOnlyClosingTagsWithoutRegionRequest(ByVal query As String)
        Using TwoRegions()
            Assert.Equal(vbCrLf & "</body>" & vbCrLf & "</html>", Run(New ASP.report_fir_aspx(), query))
        End Using
    End Sub

    <Fact>
    Sub LettersInTheMslinkListAreDropped()
        Using TwoRegions()
            ' Dropping the x turns 91x02 into 9102, so only the 上海 region is written.
            Dim html = Run(New ASP.report_fir_aspx(), "entitynum=7&mslink=91x02&mapid=1")
            Assert.Contains("上海情报区边界信息", html)
            Assert.DoesNotContain("北京", html)
        End Using
    End Sub
End Class
