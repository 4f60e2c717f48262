''' <summary>
''' Sends messages for one account through two subclasses chosen by API type. The shared SendMessage
''' goes through WeChatSendMessageApi.GetSendMessageApi(Me.Type) with the inherited AccessToken.
''' Only the MP subclass adds mass-send, preview, status, industry and template operations. Each of
''' those builds a new MPWeChatSendMessageApi and passes the token, so they reach the MP API
''' whatever Type says. Callers need to cast to MPWeChatSendMessageController to reach them.
''' </summary>
Public MustInherit Class WeChatSendMessageController
    Inherits WeChatController
    ''' <summary>
    ''' e_type defaults to SendMode.Normal and b_isvideo defaults to False. Each subclass decides
    ''' how to forward them.
    ''' </summary>
    Public MustOverride Function SendMessage(s_message As String, Optional e_type As SendMode = SendMode.Normal, Optional b_isvideo As Boolean = False) As MmsgResult
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' ApiType.QY gives the QY subclass. Every other value gives the MP subclass.
    ''' </summary>
    Public Shared Function GetSendMessageController(Type As ApiType, o_publicnoinfo As WeChatPublicNoInfo) As WeChatSendMessageController
        Select Case Type
            Case ApiType.QY
                Return New QYWeChatSendMessageController(o_publicnoinfo)
            Case Else
                Return New MPWeChatSendMessageController(o_publicnoinfo)
        End Select
    End Function
End Class
Public Class MPWeChatSendMessageController
    Inherits WeChatSendMessageController
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property
    ''' <summary>
    ''' Forwards all four arguments unchanged to the API object for Type.
    ''' </summary>
    Public Overrides Function SendMessage(s_message As String, Optional e_type As SendMode = SendMode.Normal, Optional b_isvideo As Boolean = False) As MmsgResult
        Return WeChatSendMessageApi.GetSendMessageApi(Me.Type).SendMessage(Me.AccessToken, s_message, e_type, b_isvideo)
    End Function
    Public Function SendMessageToAllOrGroup(s_messagejson As String) As MPSendToAllResult
        ' Always sends with SendMode.ByGroup and False for the video flag. The recipients are
        ' taken from the JSON.
        Return New MPWeChatSendMessageApi().SendMessageToAllOrGroup(Me.AccessToken, s_messagejson, SendMode.ByGroup, False)
    End Function
    ''' <summary>
    ''' Sends to the listed user IDs in the JSON, with the video flag fixed to False.
    ''' </summary>
    Public Function SendMessageToIDList(s_messagejson As String) As MPSendToAllResult
        Return New MPWeChatSendMessageApi().SendMessageToIDList(Me.AccessToken, s_messagejson, False)
    End Function
    ''' <summary>
    ''' i_msg_id identifies an earlier mass send. The result only reports the error code.
    ''' </summary>
    Public Function DeleteToAllMessage(i_msg_id As Long) As MmsgResult
        Return New MPWeChatSendMessageApi().DeleteToAllMessage(Me.AccessToken, i_msg_id)
    End Function
    Public Function PreviewToAllMessage(s_messagejson As String) As MPSendToAllResult
        Return New MPWeChatSendMessageApi().PreviewToAllMessage(Me.AccessToken, s_messagejson, False)
    End Function
    Public Function GetSendToAllMessageStatus(i_msg_id As Long) As MPSendToAllResult
        Return New MPWeChatSendMessageApi().GetSendToAllMessageStatus(Me.AccessToken, i_msg_id)
    End Function

    ''' <summary>
    ''' Sets the two industry IDs in a single request.
    ''' </summary>
    Public Function SetIndustry(s_industryid_1 As String, s_industryid_2 As String) As MmsgResult
        Return New MPWeChatSendMessageApi().SetIndustry(Me.AccessToken, s_industryid_1, s_industryid_2)
    End Function
    Public Function GetIndustry() As MPGetIndustryResult
        Return New MPWeChatSendMessageApi().GetIndustry(Me.AccessToken)
    End Function

    Public Function GetTemplateID(s_template_id_short As String) As MPGetTemplateIDResult
        Return New MPWeChatSendMessageApi().GetTemplateID(Me.AccessToken, s_template_id_short)
    End Function
    Public Function GetTemplateList() As MPGetTemplateListResult
        Return New MPWeChatSendMessageApi().GetTemplateList(Me.AccessToken)
    End Function
    Public Function DeleteTemplateByID(s_template_id As String) As MmsgResult
        Return New MPWeChatSendMessageApi().DeleteTemplateByID(Me.AccessToken, s_template_id)
    End Function
    ''' <summary>
    ''' The template message JSON is forwarded as it is, and the template-specific result is
    ''' returned.
    ''' </summary>
    Public Function SendTemplateMessage(s_templatemsgjson As String) As MPSendTemplateResult
        Return New MPWeChatSendMessageApi().SendTemplateMessage(Me.AccessToken, s_templatemsgjson)
    End Function
End Class
Public Class QYWeChatSendMessageController
    Inherits WeChatSendMessageController
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Public Overrides Function SendMessage(s_message As String, Optional e_type As SendMode = SendMode.Normal, Optional b_isvideo As Boolean = False) As MmsgResult
        ' e_type is passed on, but the video flag is always sent as False, whatever b_isvideo
        ' holds.
        Return WeChatSendMessageApi.GetSendMessageApi(Me.Type).SendMessage(Me.AccessToken, s_message, e_type, False)
    End Function
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property
End Class
