''' <summary>
''' Checks the page's acc, hold and restrict calls through CallerPage. Each test inserts its own
''' rows in a Using block and runs with an empty query string, so every input comes from the call's
''' arguments.
''' </summary>
Public Class AreaTests
    <Fact>
    Sub AccWritesBoundaryVhfAndHfTablesOfEachArea()
        Using db As New Rows()
            db.Add("acc_index", 9801, "A1")
            db.Add("acc", "A1", "北京")
            db.Add("query_acc_segment", "A1", "甲", "3900", "11600", "乙", "4000", "11700")
            db.Add("query_acc_segment", "A1", "乙", "4000", "11700", "丙", "4100", "11800")
            db.Add("acc_vhf", "A1", "118.1", "118.2", "H24", "119.1", "119.2", "HJ", "区域")
            db.Add("area_control_sector", "S2", "A1", "扇区二")
            db.Add("area_control_sector", "S1", "A1", "扇区一")
            db.Add("area_control_sector_vhf", "S2", "121.1", "121.2", "H24", "122.1", "122.2", "HN", "二")
            db.Add("area_control_sector_vhf", "S1", "120.1", "120.2", "H24", "123.1", "123.2", "HN", "一")
            db.Add("acc_hf", "A1", "8.9", "5.6", "HJ", "HN", "6.5", "高频")
            Dim page As New CallerPage With {.Job = Function(p) p.acc("8", "9801", "1")}
            Dim html = Run(page, "")
            Assert.Contains("北京管制区边界信息</font></td></table><table border = 1><td>序号</td>", html)
            ' Boundary rows are numbered from 0, and unlike the FIR report the coordinates are
            ' written without N or E prefixes.
            Assert.Contains("<tr><td>0&nbsp;</td><td>甲&nbsp;</td><td>3900&nbsp;</td><td>11600&nbsp;</td><td>乙&nbsp;</td><td>4000&nbsp;</td><td>11700&nbsp;</td><tr><td>1&nbsp;</td><td>乙&nbsp;</td>", html)
            Assert.Contains("北京管制区甚高频率通信信息</font></td></table><table border = 1><td>区域</td>", html)
            ' The VHF table starts with the area's own row, labelled 管制区, then has one row per
            ' sector. S1's sector comes before S2's even though S2 was inserted first.
            Assert.Contains("<td>备注</td><tr><td>管制区</td><td>118.1&nbsp;</td><td>118.2&nbsp;</td><td>H24&nbsp;</td><td>119.1&nbsp;</td><td>119.2&nbsp;</td><td>HJ&nbsp;</td><td>区域&nbsp;</td>" &
                            "<tr><td>扇区一&nbsp;</td><td>120.1&nbsp;</td><td>120.2&nbsp;</td><td>H24&nbsp;</td><td>123.1&nbsp;</td><td>123.2&nbsp;</td><td>HN&nbsp;</td><td>一&nbsp;</td>" &
                            "<tr><td>扇区二&nbsp;</td><td>121.1&nbsp;</td>", html)
            Assert.Contains("北京管制区高频率通信信息</font></td></table><table border = 1><td>日频</td><td>夜频</td><td>日频开放时间</td><td>夜频开放时间</td><td>备用频率</td><td>备注</td>" &
                            "<tr><td>8.9&nbsp;</td><td>5.6&nbsp;</td><td>HJ&nbsp;</td><td>HN&nbsp;</td><td>6.5&nbsp;</td><td>高频&nbsp;</td></table>", html)
        End Using
    End Sub

    <Fact>
    Sub HoldWritesEachRemarkAndAnEmptyTableForAMissingOne()
        Using db As New Rows()
            ' Link 9901 holds W1, and link 9902 holds W9 under "1" and W1 under "2".
            db.Add("wait_line_note", 9901, "1", "W1")
            db.Add("wait_line_note", 9902, "1", "W9")
            db.Add("wait_line_note", 9902, "2", "W1")
            db.Add("airway_special_remark", "W1", "等待高度3000米")
            Dim page As New CallerPage With {.Job = Function(p) p.hold("30", "9901,9902", "1")}
            Dim heading = "<table><td><font color = #CC6600>等待空域信息</font></td></table><table border = 1>"
            ' The exact match shows one table per link. 9902 yields an empty table because W9 has
            ' no remark, and its W1 under "2" is not written.
            Assert.Equal(heading & "<td>等待高度3000米&nbsp;</td></table>" & heading & "</table>", Run(page, ""))
        End Using
    End Sub

    <Fact>
    Sub RestrictWritesEachAreaWithItsScopeOrVertices()
        Using db As New Rows()
            ' The eleventh value chooses the boundary layout. "1" writes 多边形 and a nested vertex
            ' table from boundair_polygon, numbered from 0 with N and E prefixes. "0" writes 圆/扇形
            ' and puts the scope text itself in the three-row cell.
            db.Add("mslink_boundair", 9701, "1", "ZBR1", "北京", "0-3000", "R", "多边形范围", "演习", "H24", "1", "B1")
            db.Add("mslink_boundair", 9702, "1", "ZBD2", "上海", "0-600", "D", "半径5公里", "射击", "HJ", "0", "B2")
            db.Add("boundair_polygon", "B1", "3900", "11600")
            db.Add("boundair_polygon", "B1", "3910", "11610")
            Dim page As New CallerPage With {.Job = Function(p) p.restrict("9", "9701,9702", "1")}
            Dim html = Run(page, "")
            ' The type letter is shown with its meaning: R as R:限制区 and D as D:危险区.
            Assert.Contains("<font color = #CC6600>ZBR1限制区信息</font></td></table>" &
                            "<table border = 1><td>情报区名称：北京&nbsp;</td><td>高度上下限：0-3000&nbsp;</td><td>边界类型：多边形&nbsp;</td><tr>" &
                            "<td>限制区代码：ZBR1&nbsp;</td><td>限制区类型：R:限制区&nbsp;</td>" &
                            "<td rowspan=3><table><td>序号</td><td>纬度</td><td>经度</td><tr><td>0&nbsp;</td><td>N3900&nbsp;</td><td>E11600&nbsp;</td>" &
                            "<tr><td>1&nbsp;</td><td>N3910&nbsp;</td><td>E11610&nbsp;</td></table>&nbsp;</td><tr>" &
                            "<td colspan=2>限制原因：演习&nbsp;</td><tr><td colspan=2>限制时间：H24&nbsp;</td></table>", html)
            Assert.Contains("<td>边界类型：圆/扇形&nbsp;</td><tr><td>限制区代码：ZBD2&nbsp;</td><td>限制区类型：D:危险区&nbsp;</td>" &
                            "<td rowspan=3>半径5公里&nbsp;</td>", html)
            page.Job = Function(p) p.restrict("9", "9701", "1")
            ' A single link writes nothing at all.
            Assert.Equal("", Run(page, ""))
        End Using
    End Sub
End Class
