Imports System.IO
Imports XMLconfig

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test changes the process-wide working folder, one reason test parallelization is disabled
''' for the assembly.
''' </summary>
Public Class XmlConfigTests
    ' XmlConfig works on XmlConfig.xml of the working folder.
    Private Sub InNewFolder()
        ' A unique temporary folder per test, so no test sees another's XmlConfig.xml.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(dir)
        Environment.CurrentDirectory = dir
    End Sub

    <Fact>
    Public Sub ValueWrittenIsReadBack()
        InNewFolder()
        File.WriteAllText("XmlConfig.xml", "<Config><Old>1</Old></Config>")
        ' GetConfig is a writable property: setting a new name adds it, and setting an existing
        ' one replaces its value.
        XMLconfig.XmlConfig.GetConfig("Name") = "值"
        XMLconfig.XmlConfig.GetConfig("Old") = "2"
        Assert.Equal("值", XMLconfig.XmlConfig.GetConfig("Name"))
        Assert.Equal("2", XMLconfig.XmlConfig.GetConfig("Old"))
    End Sub

    <Fact>
    Public Sub MissingFileOrNameReadsNothing()
        InNewFolder()
        ' Without the file, reading gives Nothing; the write that follows creates the file.
        Assert.Null(XMLconfig.XmlConfig.GetConfig("Name"))
        XMLconfig.XmlConfig.GetConfig("Name") = "x"
        Assert.Equal("x", XMLconfig.XmlConfig.GetConfig("Name"))
        File.WriteAllText("XmlConfig.xml", "<Config />")
        ' A file without the element reads Nothing.
        Assert.Null(XMLconfig.XmlConfig.GetConfig("Name"))
    End Sub

    <Fact>
    Public Sub BrokenFileReadsErr()
        InNewFolder()
        File.WriteAllText("XmlConfig.xml", "<Config><Name>")
        ' Unparsable XML makes the read return text starting with "ERR:" instead of throwing.
        Assert.StartsWith("ERR:", XMLconfig.XmlConfig.GetConfig("Name"))
    End Sub
End Class
