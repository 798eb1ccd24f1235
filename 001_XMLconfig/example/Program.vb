' Sets one value in XmlConfig.xml of the working folder and prints what XmlConfig then reads:
'   mono XMLconfigExample.exe NAME VALUE
Module Program
    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.WriteLine("usage: XMLconfigExample NAME VALUE")
            Return
        End If
        XMLconfig.XmlConfig.GetConfig(args(0)) = args(1)
        Console.WriteLine(args(0) & " = " & XMLconfig.XmlConfig.GetConfig(args(0)))
    End Sub
End Module
