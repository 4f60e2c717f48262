Public Enum WeChatMessageType
    text
    location
    image
    voice
    video
    link
    shortvideo
    ''' <summary>
    ''' Brackets are needed because Event is a Visual Basic keyword.
    ''' </summary>
    [event]
    news
    music
    transfer_customer_service
    file
    mpnews
    wxcard
    QYKF
    chat
    mpvideo
End Enum

''' <summary>
''' NONE is -1, so subscribe is 0. A field left unset reads as subscribe, not NONE. Inserting a
''' member renumbers every later one.
''' </summary>
Public Enum MessageEventType
    NONE = -1
    subscribe            '订阅
    unsubscribe          '取消订阅
    _subscribe_SCAN      '扫描带参数二维码事件：用户未关注时，进行关注后的事件推送
    SCAN                 '扫描带参数二维码事件：用户已关注时的事件推送
    CLICK                '点击菜单拉取消息时的事件推送
    VIEW                 '点击菜单跳转链接时的事件推送
    LOCATION             '上报地理位置事件
    scancode_push        '扫码推事件的事件推送
    scancode_waitmsg     '扫码推事件且弹出“消息接收中”提示框的事件推送
    pic_sysphoto         '弹出系统拍照发图的事件推送
    pic_photo_or_album   '弹出拍照或者相册发图的事件推送
    pic_weixin           '弹出微信相册发图器的事件推送
    location_select      '弹出地理位置选择器的事件推送
    enter_agent          '进入应用
    batch_job_result     '异步任务完成事件推送
    MASSSENDJOBFINISH    '发送结果
    TEMPLATESENDJOBFINISH  '发送结果
    kf_create_session    '客户接入会话
    kf_close_session     '客户会话关闭
    kf_switch_session    ' 客户会话切换
    qualification_verify_success '认证成功
    qualification_verify_fail    '认证失败
    naming_verify_success       '名称认证成功（即命名成功）
    naming_verify_fail      '名称认证失败（这时虽然客户端已经发起了重命名操作，又或认证已超时，但未命名成功，认证失败
    annual_renew           ' 年审通知
    verify_expired          '认证过期失效通知
End Enum

Public Enum SecretType
    Group
    Chat
    KF
End Enum

''' <summary>
''' No member is 0, so a field left unset matches neither name.
''' </summary>
Public Enum ReMagTypeEnum
    Common = 1
    [Event] = 2
End Enum

Public Enum SendMode
    Normal = -1   '应用内模式，-1时仅用于获取应用内界面类型
    [Single] = 0    '单人模式
    QyPub = 1    '企业公共模式
    ByGroup = 2  '按标签
    ByUserList = 3 '按个人
    Preview = 4 '预览
    All = 5
End Enum

Public Enum UpstreaMsgEnum
    Normal = 0
    Hour = 1
    Week = 2
    Month = 3
    Dist = 4
    DistWeek = 5
    DistMonth = 6
End Enum

''' <summary>
''' Unknown comes first, so it is 0, the value of an unset field.
''' </summary>
Public Enum WeChatSex
    Unknown
    Male
    Female
End Enum


''' <summary>
''' Both failure codes are negative and Success is 0, so the sign separates failure from success
''' or delay.
''' </summary>
Public Enum UdpRetuenCode
    UDPTimeOut = -999
    Failure = -1
    Success = 0
    Delayed = 1

End Enum

Public Enum QmeScanType
    qrcode = 0

End Enum
''' <summary>
''' 带参数二维码的类型
''' </summary>
''' <remarks></remarks>
Public Enum QrCodeActionEnum
    ''' <summary>
    ''' 临时
    ''' </summary>
    ''' <remarks></remarks>
    QR_SCENE
    ''' <summary>
    ''' 永久
    ''' </summary>
    ''' <remarks></remarks>
    QR_LIMIT_SCENE
    ''' <summary>
    ''' This is implicitly 2, after QR_SCENE = 0 and QR_LIMIT_SCENE = 1.
    ''' </summary>
    QR_LIMIT_STR_SCENE
End Enum

''' <summary>
''' 素材类型
''' </summary>
''' <remarks></remarks>
Public Enum UploadMediaTypeEnum
    ''' <summary>
    ''' Unknown takes -1, so numbering restarts at image = 0 and runs to mpnews = 6.
    ''' </summary>
    Unknown = -1
    image = 0
    voice
    video
    thumb
    news
    file
    mpnews
End Enum

''' <summary>
''' 重定向的类型
''' </summary>
''' <remarks></remarks>
Public Enum RedirectTypeEnum
    ''' <summary>
    ''' 不进行消息回复
    ''' </summary>
    ''' <remarks></remarks>
    NotReply = 0
    ''' <summary>
    ''' 立即回复
    ''' </summary>
    ''' <remarks></remarks>
    ReplyImmediately = 1
    ''' <summary>
    ''' 转接客服
    ''' </summary>
    ''' <remarks></remarks>
    TrunDKF = 2
End Enum
