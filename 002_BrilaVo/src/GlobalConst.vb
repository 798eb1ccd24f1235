Public Delegate Sub SetText(ByVal str As String)
#Region "短信类型"
''' <summary>
    ''' 信息类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum msgType
        ''' <summary>
        ''' 新消息
        ''' </summary>
        ''' <remarks></remarks>
        newMessage
        ''' <summary>
        ''' 我最近发出
        ''' </summary>
        ''' <remarks></remarks>
        MyRecentlyPostMessage
        ''' <summary>
        ''' 非系统消息
        ''' </summary>
        ''' <remarks></remarks>
        noSystemMessage
    End Enum
#End Region
