Public Class C_ZENVIDEX
    Public Sub New()

    End Sub

    Private _Content As String = ""

    Public Property Content() As String
        Get
            Return _Content
        End Get
        Set(ByVal value As String)
            _Content = value
        End Set
    End Property

    Private _credit As String


    Public Property credit() As String
        Get
            Return _credit
        End Get
        Set(ByVal value As String)
            _credit = value
        End Set
    End Property
    Private _EndState As String = ""

    Public Property EndState() As String
        Get
            Return _EndState
        End Get
        Set(ByVal value As String)
            _EndState = value
        End Set
    End Property

    Private _Point As Decimal


    Public Property Point() As Decimal
        Get
            Return _Point
        End Get
        Set(ByVal value As Decimal)
            _Point = value
        End Set
    End Property

    Private _PostDateTime As DateTime = DateTime.Now

    Public Property PostDateTime() As DateTime
        Get
            Return _PostDateTime
        End Get
        Set(ByVal value As DateTime)
            _PostDateTime = value
        End Set
    End Property

    Private _PostUserId As Decimal

    Public Property PostUserId() As Decimal
        Get
            Return _PostUserId
        End Get
        Set(ByVal value As Decimal)
            _PostUserId = value
        End Set
    End Property

    Private _PostUserName As String = ""

    Public Property PostUserName() As String
        Get
            Return _PostUserName
        End Get
        Set(ByVal value As String)
            _PostUserName = value
        End Set
    End Property

    Private _PostUserNickName As String = ""

    Public Property PostUserNickName() As String
        Get
            Return _PostUserNickName
        End Get
        Set(ByVal value As String)
            _PostUserNickName = value
        End Set
    End Property

    Private _rank As String = ""

    Public Property rank() As String
        Get
            Return _rank
        End Get
        Set(ByVal value As String)
            _rank = value
        End Set
    End Property
    Private _ranknum As String = ""

    Public Property ranknum() As String
        Get
            Return _ranknum
        End Get
        Set(ByVal value As String)
            _ranknum = value
        End Set
    End Property
    Private _ReadNum As String = ""

    Public Property ReadNum() As String
        Get
            Return _ReadNum
        End Get
        Set(ByVal value As String)
            _ReadNum = value
        End Set
    End Property

    Private _ReplyID As Decimal

    Public Property ReplyID() As Decimal
        Get
            Return _ReplyID
        End Get
        Set(ByVal value As Decimal)
            _ReplyID = value
        End Set
    End Property
    Private _ReplyNum As Decimal
    
    Public Property ReplyNum() As Decimal
        Get
            Return _ReplyNum
        End Get
        Set(ByVal value As Decimal)
            _ReplyNum = value
        End Set
    End Property
    Private _RoomId As Decimal
    ''' <summary>
    ''' 版面id
    ''' </summary>
    Public Property RoomId() As Decimal
        Get
            Return _RoomId
        End Get
        Set(ByVal value As Decimal)
            _RoomId = value
        End Set
    End Property
    Private _RoomName As String = ""
    ''' <summary>
    ''' 版面名称
    ''' </summary>
    Public Property RoomName() As String
        Get
            Return _RoomName
        End Get
        Set(ByVal value As String)
            _RoomName = value
        End Set
    End Property

    Private _TopicId As Decimal

    Public Property TopicId() As Decimal
        Get
            Return _TopicId
        End Get
        Set(ByVal value As Decimal)
            _TopicId = value
        End Set
    End Property
    Private _TopicName As String = ""

    Public Property TopicName() As String
        Get
            Return _TopicName
        End Get
        Set(ByVal value As String)
            _TopicName = value
        End Set
    End Property
End Class
