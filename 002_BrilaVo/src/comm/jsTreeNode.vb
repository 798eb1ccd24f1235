' Builds a tree node from one line of JavaScript that defines a node of a script-built tree.
' Setting jsData re-runs init, which takes the node index from the tree.nodes['...'] key and reads
' a quoted, semicolon-separated list of name:value entries. Each value is URL-decoded as UTF-8
' into a read-only property, and the node's displayed Text comes from the text entry. HasProced is
' not touched here; callers set it and read it.
Imports System.Web

Namespace comm
Public Class jsTreeNode
    Inherits TreeNode

    Private _hint As String = ""
    Private _index As String = ""
    Private _text As String = ""
    Private _url As String = ""
    Private _data As String = ""
    Private _childNodesFileName As String = ""
    Private _jsData As String
    Private _hasProced As Boolean

    Sub New(ByVal data As String)
        ' Assigning through the property rather than the field makes construction parse the script
        ' at once.
        Me.jsData = data
    End Sub

    Private Function utf8(ByVal utf8code As String) As String
        Return HttpUtility.UrlDecode(utf8code, System.Text.Encoding.UTF8)
    End Function

    Public ReadOnly Property url() As String
        Get
            Return Me._url
        End Get
    End Property

    Public ReadOnly Property StrText() As String
        Get
            Return Me._text
        End Get
    End Property

    Public Property jsData() As String
        Get
            Return Me._jsData
        End Get
        Set(ByVal value As String)
            Me._jsData = value
            init()

        End Set
    End Property

    Public ReadOnly Property StrIndex() As String
        Get
            Return Me._index
        End Get
    End Property
    Public ReadOnly Property hint() As String
        Get
            Return Me._hint
        End Get
    End Property

    Public Property HasProced() As Boolean
        Get
            Return Me._hasProced
        End Get
        Set(ByVal value As Boolean)
            Me._hasProced = value
        End Set
    End Property

    Public ReadOnly Property data() As String
        Get
            Return Me._data
        End Get
    End Property

    Public ReadOnly Property childNodesFileName() As String
        Get
            Return Me._childNodesFileName
        End Get
    End Property


    Private Sub init()
        ' The character class accepts digits, underscores and plus signs, so a key such as 2_5_1
        ' is captured whole.
        Me._index = RegMatch.Match("tree.nodes\['(?<ID>[\d+_\d+]+)'\]", Me._jsData, "ID")
        Dim tmp As String
        ' If turns a Nothing result into an empty string, so Replace and Split below always get a
        ' string.
        tmp = If(RegMatch.Match("'(?<data>[^\']+)';", Me._jsData, "data"), "")
        ' Every space is removed, including spaces inside values, before the text is split into
        ' entries.
        tmp = tmp.Replace(" ", "")

        Dim props() As String = tmp.Split(";")
        Dim value As String
        For Each avar As String In props
            ' Takes everything after the first colon. For "text:abc" IndexOf is 4, so the last
            ' 8-4-1=3 characters give "abc". An entry with no colon has IndexOf -1 and keeps the
            ' whole entry.
            value = Right(avar, avar.Length - avar.IndexOf(":") - 1).Trim
            ' Names are matched by prefix. A childNodesFileName entry also sets ImageIndex to 1,
            ' while other nodes keep the default image index.
            If avar.StartsWith("childNodesFileName") Then Me._childNodesFileName = utf8(value) : ImageIndex = 1
            If avar.StartsWith("data") Then Me._data = utf8(value)
            If avar.StartsWith("text") Then Me._text = utf8(value)
            If avar.StartsWith("url") Then Me._url = utf8(value)
            If avar.StartsWith("hint") Then Me._hint = utf8(value)
        Next
        ' Text is what the TreeNode displays; it stays empty when there is no text entry.
        Me.Text = StrText
    End Sub
End Class
End Namespace
