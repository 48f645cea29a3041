Imports System.Xml.Serialization

''' <summary>The start (settings, database, screen definition, system row, names).</summary>
Public Class StartTests
    Public Sub New()
        subDB_Reset()
        subINI_Reset()
    End Sub

    <Fact>
    Public Sub Start_WritesDefaultDefinitionAndReadsSystemAndNames()
        Dim strTitle As String = Nothing
        RunProgram(Sub(frm) strTitle = frm.Text)

        Assert.Equal("MT1054お誕生日リスト", strTitle)
        ' 4 and 31 come from the system row that the seeded database holds.
        Assert.Equal(4, gint期首)
        Assert.Equal(31, gint締日)
        Assert.Equal(5, gdtbSname.Rows.Count)
        ' Captions are padded, hence TrimEnd; entry 12 is the birth-month item.
        Assert.Equal("誕生月 :", gudt項目Data(12).mstrName.TrimEnd)
        Dim strXml As String = File.ReadAllText(gstr画面定義, Shift_JIS)
        Assert.Contains("<Xmlランク>Dummy,誕生月 :", strXml)
        ' Lowercased, so only the declared encoding's name matters, not its case.
        Assert.Contains("encoding=""shift_jis""", strXml.ToLower)
    End Sub

    <Fact>
    Public Sub Start_ReadsAnExistingDefinition()
        RunProgram(Sub(frm) Return)
        ' The first run wrote the default definition; renaming a caption in it shows that the next
        ' start reads the file rather than the defaults.
        File.WriteAllText(gstr画面定義, File.ReadAllText(gstr画面定義, Shift_JIS).Replace("上位何名 :", "上位人数 :"), Shift_JIS)

        RunProgram(Sub(frm) Return)

        Assert.Equal("上位人数 :", gudt項目Data(14).mstrName.TrimEnd)
    End Sub

    <Fact>
    Public Sub Start_UnreadableDefinition_ShowsMessageAndEnds()
        File.WriteAllText(gstr画面定義, "<XmlData><Xml名称>", Shift_JIS)
        Dim blnShown As Boolean = False

        RunProgram(Sub(frm) blnShown = True)

        ' The screen is never shown, and the message box text is recorded.
        Assert.False(blnShown)
        Assert.Contains("画面定義ファイルが読めません。", gMessages)
    End Sub

    <Fact>
    Public Sub CommonStart_MissingSettingsFile_ReturnsFalse()
        ' A folder with no settings file: the common start returns False rather than throwing.
        Dim objCommDB As New clsCommDB With {.mstrPATH = Path.Combine(gstrAppDir, "nowhere")}
        Assert.False(objCommDB.pfc共通開始())
    End Sub
End Class
