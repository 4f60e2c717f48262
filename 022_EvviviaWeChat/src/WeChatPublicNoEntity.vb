Imports System
Imports System.Collections.Generic

Public Class WeChatPublicNoEntity
    Inherits WeChatPublicNoInfo

    Private _PublicNoID As String
    Private _WeChatNumber As String = Nothing

    Private _BindingEmail As String = Nothing

    Private _IsEnabled As Boolean = Nothing

    ''' <summary>
    ''' 微信公众号ID
    ''' </summary>
    Public Property PublicNoID As String
        Get
            Return _PublicNoID
        End Get
        Set(value As String)
            _PublicNoID = value
        End Set
    End Property

    ''' <summary>
    ''' 微信号（微信号是开发者在公众平台申请时填写的）
    ''' </summary>
    Public Property WeChatNumber As String
        Get
            Return _WeChatNumber
        End Get
        Set(value As String)
            _WeChatNumber = value
        End Set
    End Property

    ''' <summary>
    ''' 关联的邮箱
    ''' </summary>
    Public Property BindingEmail As String
        Get
            Return _BindingEmail
        End Get
        Set(value As String)
            _BindingEmail = value
        End Set
    End Property

    ''' <summary>
    ''' 账号状态
    ''' </summary>
    Public Property IsEnabled As Boolean
        Get
            Return _IsEnabled

        End Get
        Set(value As Boolean)
            _IsEnabled = value
        End Set
    End Property



    ''' <summary>
    ''' This is an alias for QySecrets. Both names get and set the one list kept in the base
    ''' class; the JSON holds the list once, under QySecrets.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore>
    Public Property PublicNoSecret As List(Of WeChatPublicNoSecret)
        Get
            Return MyBase.QySecrets
        End Get
        Set(value As List(Of WeChatPublicNoSecret))
            MyBase.QySecrets = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing before any registration when PublicNoID is Nothing or empty. Otherwise
    ''' the account is added to WeChatServer and looked up by Key, not by PublicNoID.
    ''' </summary>
    Public Function GetWeChatServer(Optional b_isDebug As Boolean = False, Optional s_agentid As String = "0") As WeChatPublicNo
        If String.IsNullOrEmpty(PublicNoID) Then
            Return Nothing
        End If
        WeChatServer.Add(Me)
        ' CanLog is set again from b_isDebug on every call. It is not kept from an earlier
        ' call.
        WeChatServer.Server(Key).CanLog = b_isDebug
        Return WeChatServer.Server(Key)
    End Function
End Class
