''' <summary>
''' 消息类型
''' </summary>
''' <remarks></remarks>
Public Enum WeChatMessageType

    ''' <summary>
    ''' 文本
    ''' </summary>
    ''' <remarks></remarks>
    text

    ''' <summary>
    ''' 图片
    ''' </summary>
    ''' <remarks></remarks>
    image

    ''' <summary>
    ''' 语音
    ''' </summary>
    ''' <remarks></remarks>
    voice

    ''' <summary>
    ''' 视频
    ''' </summary>
    ''' <remarks></remarks>
    video

    ''' <summary>
    ''' 小视频
    ''' </summary>
    ''' <remarks></remarks>
    shortvideo

    ''' <summary>
    ''' 位置
    ''' </summary>
    ''' <remarks></remarks>
    location

    ''' <summary>
    ''' 链接
    ''' </summary>
    ''' <remarks></remarks>
    link

    ''' <summary>
    ''' 图文
    ''' </summary>
    ''' <remarks></remarks>
    news

    ''' <summary>
    ''' 音乐(主动回复消息中不支持)
    ''' </summary>
    ''' <remarks></remarks>
    music

    ''' <summary>
    ''' 事件推送
    ''' </summary>
    ''' <remarks></remarks>
    [event]

    ''' <summary>
    ''' 文件
    ''' </summary>
    ''' <remarks></remarks>
    file

    ''' <summary>
    ''' 名片
    ''' </summary>
    ''' <remarks></remarks>
    miniprogrampage

    ''' <summary>
    ''' 微信小店
    ''' </summary>
    ''' <remarks></remarks>
    express

    ''' <summary>
    ''' 卡券
    ''' </summary>
    ''' <remarks></remarks>
    card

    ''' <summary>
    ''' 菜单消息
    ''' </summary>
    ''' <remarks></remarks>
    msgmenu

    ''' <summary>
    ''' 新增的图文消息
    ''' </summary>
    ''' <remarks></remarks>
    mpnews

End Enum
