''' <summary>
''' Starts the program, checks the range screen's title, default From/To values and which range
''' fields show, then presses key 1 and expects the program to end with its settings file rewritten.
''' </summary>
<Collection("program")>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheRangeScreenAndF1EndsWritingTheSettingsBack()
        ' Deleting the layout first makes the check after StartProgram prove that start-up writes
        ' it.
        IO.File.Delete(LayoutFile)
        Dim datIni As Date = IO.File.GetLastWriteTimeUtc(IniFile)
        ' Waiting over a second lets a rewrite get a later write time even where timestamps keep
        ' only whole seconds.
        Threading.Thread.Sleep(1100)
        StartProgram()
        Assert.True(IO.File.Exists(LayoutFile))
        Dim frm = gFrmプリント範囲
        UI(frm, Sub()
                    Assert.Equal("顧客企画実績表", frm.CntHP.Controls("lblHP0").Text)
                    Assert.Equal({"店舗コード*:   ", "0", "99999"}, {frm.lbl店舗.Text, frm.txt店舗From.Text, frm.txt店舗To.Text})
                    Assert.Equal({"開始日付*:     ", "0000/00/00", "9999/99/99"}, {frm.lbl日付.Text, frm.txt日付From.Text, frm.txt日付To.Text})
                    Assert.Equal({"企画番号 : ", "0", "999999"}, {frm.lblレポート.Text, frm.txtレポートFrom.Text, frm.txtレポートTo.Text})
                    Assert.True(frm.txt店舗From.Visible AndAlso frm.txt日付To.Visible AndAlso frm.txtレポートTo.Visible)
                    Assert.False(frm.txt部門From.Visible)
                End Sub)
        ' This is posted without waiting because key 1 ends the program's thread, and Ended then
        ' joins that thread for up to 20 seconds.
        Post(frm, Sub() frm.CntFP.cntFkey_Down_Chk(1))
        Assert.True(Ended(), "program did not end")
        Assert.True(IO.File.GetLastWriteTimeUtc(IniFile) > datIni, "settings not written")
    End Sub

End Class
