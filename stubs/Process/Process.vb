' Stand-in for Process.Start(address) where Mono cannot open an address (off Windows): Mono 6.8
' finds the opener and still reports failure. Visual Basic binds this class of the program ahead of
' System.Diagnostics.Process, so the program's Process.Start(address) hands the address to xdg-open
' (Debian's xdg-utils), which opens it in the user's browser.
Public Class Process
    Public Shared Sub Start(ByVal fileName As String)
        System.Diagnostics.Process.Start("xdg-open", """" & fileName & """")
    End Sub
End Class
