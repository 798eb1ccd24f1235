''' <summary>
''' Plain holder for one message read from a list page: GetNewMsg fills every property from one
''' regex match, as text. All fields except 接受方 start as an empty string, so 接受方 stays Nothing until
''' it is set.
''' </summary>
Public Class Msg
    Private _编号 As String = ""
    Private _发送方 As String = ""
    Private _接受方 As String
    Private _发送时间 As String = ""
    Private _内容 As String = ""

    Public Property 编号() As String
        Get
            Return Me._编号
        End Get
        Set(ByVal value As String)
            Me._编号 = value
        End Set
    End Property


    Public Property 接受方() As String
        Get
            Return Me._接受方
        End Get
        Set(ByVal value As String)
            Me._接受方 = value
        End Set
    End Property

    Public Property 发送方() As String
        Get
            Return Me._发送方
        End Get
        Set(ByVal value As String)
            Me._发送方 = value
        End Set
    End Property

    Public Property 发送时间() As String
        Get
            Return Me._发送时间
        End Get
        Set(ByVal value As String)
            Me._发送时间 = value
        End Set
    End Property

    Public Property 内容() As String
        Get
            Return Me._内容
        End Get
        Set(ByVal value As String)
            Me._内容 = value
        End Set
    End Property


End Class
