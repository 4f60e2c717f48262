''' <summary>
''' 接口类型(与RequestToken.PubNoType相同：0：企业号，1：公众号)
''' </summary>
Public Enum ApiType
    QY = 0
    MP = 1
End Enum

''' <summary>
''' 接口返回码（只列出代码用到的）
''' </summary>
Public Enum ReturnCode
    UnknowError = -9999
    系统错误 = -1000
    系统繁忙 = -1
    请求成功 = 0
    不合法的参数 = 40035
End Enum

''' <summary>
''' Token类型
''' </summary>
Public Enum TokenTypeEnum
    最新接口调用凭据 = 0
    OAuth2接口凭据 = 1
    Openid的Oauth2接口凭据 = 2
End Enum

''' <summary>
''' AccessToken的获取方式（SharedValues.AccessTokenGetMode，默认0）
''' </summary>
Public Enum AccessTokenGetModeEnum
    服务自己获取 = 0
    UDP服务获取 = 1
    通过WebService获取 = 2
    通过Evvivia数据库获取 = 3
End Enum

''' <summary>
''' WeChatControllerManager.GetController 的控制器类型
''' </summary>
Public Enum ControllerTypeEnum
    Send
    Media
    Menu
    User
    Agent
    Kf
    QyChat
    Common
End Enum

''' <summary>
''' UDP中转结果码
''' </summary>
Public Enum FoxResultCode
    Success = 0
End Enum

''' <summary>
''' 菜单按钮类型（名称即接口中的type）
''' </summary>
Public Enum ButtonType
    view
    media_id
    view_limited
End Enum
