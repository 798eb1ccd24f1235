Imports BrilaVo.comm

''' <summary>
''' Checks two parsing helpers from the comm namespace: lines of the tree's node script, and the
''' RegMatch wrappers around regular expressions.
''' </summary>
Public Class CommTests
    <Fact>
    Public Sub TreeLineIsParsed()
        ' A node line holds its index in the brackets and, in the quoted part, semicolon-separated
        ' key:value pairs with percent-escaped values; the test expects the escapes decoded, so
        ' data's %3D comes back as "=".
        Dim n As New jsTreeNode("tree.nodes['5_51'] = 'text:%E7%BB%84%20A;hint:h;data:roomid%3D51;url:/a.asp;childNodesFileName:c.js';")
        Assert.Equal("5_51", n.StrIndex)
        Assert.Equal("组 A", n.Text)
        Assert.Equal("roomid=51", n.data)
        Assert.Equal("/a.asp", n.url)
        Assert.Equal("c.js", n.childNodesFileName)
        Assert.Equal("h", n.hint)
        ' A key missing from the line leaves its property as an empty string, not Nothing.
        Assert.Equal("", New jsTreeNode("tree.nodes['1_2'] = 'text:x';").childNodesFileName)
        ' A script line that assigns no node gives a node with empty Text instead of throwing.
        Assert.Equal("", New jsTreeNode("var tree = new Tree();").Text)
    End Sub

    <Fact>
    Public Sub RegMatchFindsGroupsAndSurvivesBadPatterns()
        ' The third argument names the capture group; its text is returned, and a failed match
        ' gives Nothing.
        Assert.Equal("42", RegMatch.Match("id=(?<ID>\d+)", "a id=42 b", "ID"))
        Assert.Null(RegMatch.Match("id=(?<ID>\d+)", "none", "ID"))
        Assert.True(RegMatch.Match("b+", "abbc"))
        Assert.Equal(2, RegMatch.Matches("\d", "a1b2").Count)
        ' An unparsable pattern makes Matches return Nothing instead of raising the regex
        ' exception.
        Assert.Null(RegMatch.Matches("(", "a"))
        ' The input is found by its name attribute even in an upper-case tag, and the whole quoted
        ' value comes back, spaces included.
        Assert.Equal("v 1", RegMatch.GetInputValue("__VIEWSTATE", "<INPUT type=""hidden"" name=""__VIEWSTATE"" value=""v 1"" />"))
        Assert.Equal("", RegMatch.GetInputValue("x", "<input name=""y"" value=""1"">"))
    End Sub
End Class
