' Holds the configuration of one public account: credentials, message signing and encryption
' settings, server options, a list of secrets and a set of named callback configurations. Key
' identifies the account and falls back to DeveloperID. WeChatPublicNoEntity.GetWeChatServer adds
' the entity to WeChatServer and then looks it up in WeChatServer.Server by this Key.
' WeChatPublicNoCallbackInfo describes one callback set kept in Tokens. All members are plain
' state, and nothing here validates values or contacts a server.
Imports System
Imports System.Collections.Generic

Public Class WeChatPublicNoInfo
    Inherits EntityBase

    ''' <summary>
    ''' This is only the backing value; it is read through Key, which substitutes DeveloperID when
    ''' this field is Nothing or empty.
    ''' </summary>
    Private _Key As String
    ''' <summary>
    ''' DeveloperID is also the fallback for Key, so changing it changes Key whenever _Key is empty.
    ''' </summary>
    Private _DeveloperID As String
    Private _DeveloperSecret As String
    Private _PublicName As String = Nothing
    Private _OpenID As String = Nothing
    Private _Organization As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Boolean or Short gives its default, so these flags start False and
    ''' these numbers start 0.
    ''' </summary>
    Private _IsCertified As Boolean = Nothing
    Private _Token As String = Nothing
    Private _EncodingAESKey As String = Nothing
    Private _Description As String = Nothing
    Private _Logo As String = Nothing
    Private _PublicNoType As Short = Nothing
    Private _SeverUrl As String = Nothing
    Private _IsStart As Boolean = Nothing '是否开启WebApi
    Private _ServerType As Short = Nothing '服务器类型
    ''' <summary>
    ''' Defaults to 0, the first mode in the property's own list.
    ''' </summary>
    Private _CryptMsgType As Short = Nothing '消息加密方式

    ''' <summary>
    ''' For example, with _Key Nothing and DeveloperID "wx1", Key returns "wx1", and assigning ""
    ''' gives the same. A serializer that reads this property writes "wx1" even though _Key is
    ''' empty.
    ''' </summary>
    Public Property Key As String
        Get
            Return If(String.IsNullOrEmpty(_Key), DeveloperID, _Key)
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property
    ''' <summary>
    ''' 开发者ID   
    ''' </summary>
    Public Property DeveloperID As String
        Get
            Return _DeveloperID
        End Get
        Set(value As String)
            _DeveloperID = value
        End Set
    End Property
    ''' <summary>
    ''' 开发者密码    
    ''' </summary>
    Public Property DeveloperSecret As String
        Get
            Return _DeveloperSecret
        End Get
        Set(value As String)
            _DeveloperSecret = value
        End Set
    End Property


    ''' <summary>
    ''' 公众号名称
    ''' </summary>
    Public Property PublicName As String
        Get
            Return _PublicName
        End Get
        Set(value As String)
            _PublicName = value
        End Set
    End Property

    ''' <summary>
    ''' OpenID                                                   
    ''' </summary>
    Public Property OpenID As String
        Get
            Return _OpenID
        End Get
        Set(value As String)
            _OpenID = value
        End Set
    End Property

    ''' <summary>
    ''' 组织机构
    ''' </summary>
    Public Property Organization As String
        Get
            Return _Organization
        End Get
        Set(value As String)
            _Organization = value
        End Set
    End Property


    ''' <summary>
    ''' 是否己实名认证                                                                                  
    ''' </summary>
    Public Property IsCertified As Boolean
        Get
            Return _IsCertified

        End Get
        Set(value As Boolean)
            _IsCertified = value
        End Set
    End Property

    ''' <summary>
    ''' 签名Token                                           
    ''' </summary>
    Public Property Token As String
        Get
            Return _Token
        End Get
        Set(value As String)
            _Token = value
        End Set
    End Property

    ''' <summary>
    ''' 消息加密密钥
    ''' </summary>
    Public Property EncodingAESKey As String
        Get
            Return _EncodingAESKey
        End Get
        Set(value As String)
            _EncodingAESKey = value
        End Set
    End Property


    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Logo As String
        Get
            Return _Logo
        End Get
        Set(value As String)
            _Logo = value
        End Set
    End Property

    Public Property PublicNoType As Short
        Get
            Return _PublicNoType
        End Get
        Set(value As Short)
            _PublicNoType = value
        End Set
    End Property

    ''' <summary>
    ''' 服务器地址
    ''' </summary>
    Public Property SeverUrl As String
        Get
            Return _SeverUrl
        End Get
        Set(value As String)
            _SeverUrl = value
        End Set
    End Property

    Public Property IsStart As Boolean
        Get
            Return _IsStart
        End Get
        Set(value As Boolean)
            _IsStart = value
        End Set
    End Property

    Public Property ServerType As Short
        Get
            Return _ServerType
        End Get
        Set(value As Short)
            _ServerType = value
        End Set
    End Property

    ''' <summary>
    ''' 消息加密方式(0:明文,1:安全,2:兼容)
    ''' </summary>
    Public Property CryptMsgType As Short
        Get
            Return _CryptMsgType
        End Get
        Set(value As Short)
            _CryptMsgType = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, so QySecrets is not Nothing on a new object.
    ''' WeChatPublicNoEntity.PublicNoSecret reads and writes this same field, so assigning through
    ''' either name replaces it for both.
    ''' </summary>
    Private _QySecrets As New List(Of WeChatPublicNoSecret)

    ''' <summary>
    ''' The setter accepts Nothing, after which callers that iterate QySecrets must check for it.
    ''' </summary>
    Public Property QySecrets As List(Of WeChatPublicNoSecret)
        Get
            Return _QySecrets
        End Get
        Set(value As List(Of WeChatPublicNoSecret))
            _QySecrets = value
        End Set
    End Property

    '多套回调    
    Private _Tokens As New Dictionary(Of String, WeChatPublicNoCallbackInfo)()

    ''' <summary>
    ''' The default comparer matches keys case-sensitively. Add throws on a repeated key while the
    ''' indexer overwrites, and replacing the dictionary through the setter discards earlier
    ''' entries. No code here keeps a key equal to its value's CallbackKey.
    ''' </summary>
    Public Property Tokens As Dictionary(Of String, WeChatPublicNoCallbackInfo)
        Get
            Return _Tokens
        End Get
        Set(value As Dictionary(Of String, WeChatPublicNoCallbackInfo))
            _Tokens = value
        End Set
    End Property
End Class
''' <summary>
''' One callback configuration: its key, an Agentid, the URL, and the Token and EncodingAESKey used
''' for that callback, kept apart from the account-level Token and EncodingAESKey.
''' </summary>
Public Class WeChatPublicNoCallbackInfo
    Inherits EntityBase


    ''' <summary>
    ''' 回调套KEY
    ''' </summary>
    Public Property CallbackKey As String
        Get
            Return m_CallbackKey
        End Get
        Set(value As String)
            m_CallbackKey = value
        End Set
    End Property
    Private m_CallbackKey As String

    ''' <summary>
    '''  回调值
    ''' </summary>
    Public Property Agentid As Int32
        Get
            Return m_Agentid
        End Get
        Set(value As Int32)
            m_Agentid = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at 0, so a callback whose Agentid was never assigned reads as 0.
    ''' </summary>
    Private m_Agentid As Int32

    ''' <summary>
    '''  回调地址
    ''' </summary>
    Public Property URL As String
        Get
            Return m_URL
        End Get
        Set(value As String)
            m_URL = value
        End Set
    End Property
    Private m_URL As String

    ''' <summary>
    ''' 回调Token
    ''' </summary>
    Public Property Token As String
        Get
            Return m_Token
        End Get
        Set(value As String)
            m_Token = value
        End Set
    End Property
    ''' <summary>
    ''' Independent of WeChatPublicNoInfo.Token, because each callback set carries its own value.
    ''' </summary>
    Private m_Token As String

    ''' <summary>
    ''' 回调EncodingAESKey
    ''' </summary>
    Public Property EncodingAESKey As String
        Get
            Return m_EncodingAESKey
        End Get
        Set(value As String)
            m_EncodingAESKey = value
        End Set
    End Property
    Private m_EncodingAESKey As String


    ''' <summary>
    ''' This is a Short that defaults to 0, and no member in this file interprets its values.
    ''' </summary>
    Public Property CallbackType As Short
        Get
            Return m_CallbackType
        End Get
        Set(value As Short)
            m_CallbackType = value
        End Set
    End Property
    Private m_CallbackType As Short
End Class
