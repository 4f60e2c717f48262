''' <summary>
''' Gathers the settings of one agent as plain string and Int32 properties over private fields, with
''' no validation or derived values. The string fields start as Nothing and the Int32 fields start
''' at 0, so report_location_flag, isreportuser and isreportenter read as 0 until a caller sets
''' them. agentid is held as a string rather than a number, so any conversion happens outside this
''' class. home_url, redirect_domain and chat_extension_url are stored exactly as given, and nothing
''' here checks their form. Unlike the agent list result, this class extends EntityBase rather than
''' MmsgResult.
''' </summary>
Public Class WeChatQYAgentUpInfo
    Inherits EntityBase

    Private _agentid As String
    Private _name As String
    Private _logo_mediaid As String
    Private _description As String
    Private _home_url As String
    Private _redirect_domain As String
    Private _report_location_flag As Int32
    Private _isreportuser As Int32
    Private _isreportenter As Int32
    Private _chat_extension_url As String


    Public Property agentid() As String
        Get
            Return Me._agentid
        End Get
        Set(ByVal value As String)
            Me._agentid = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = value
        End Set
    End Property

    Public Property logo_mediaid() As String
        Get
            Return Me._logo_mediaid
        End Get
        Set(ByVal value As String)
            Me._logo_mediaid = value
        End Set
    End Property

    Public Property description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Me._description = value
        End Set
    End Property

    Public Property home_url() As String
        Get
            Return Me._home_url
        End Get
        Set(ByVal value As String)
            Me._home_url = value
        End Set
    End Property

    Public Property redirect_domain() As String
        Get
            Return Me._redirect_domain
        End Get
        Set(ByVal value As String)
            Me._redirect_domain = value
        End Set
    End Property

    Public Property report_location_flag() As Int32
        Get
            Return Me._report_location_flag
        End Get
        Set(ByVal value As Int32)
            Me._report_location_flag = value
        End Set
    End Property

    Public Property isreportuser() As Int32
        Get
            Return Me._isreportuser
        End Get
        Set(ByVal value As Int32)
            Me._isreportuser = value
        End Set
    End Property

    Public Property isreportenter() As Int32
        Get
            Return Me._isreportenter
        End Get
        Set(ByVal value As Int32)
            Me._isreportenter = value
        End Set
    End Property

    Public Property chat_extension_url() As String
        Get
            Return Me._chat_extension_url
        End Get
        Set(ByVal value As String)
            Me._chat_extension_url = value
        End Set
    End Property

End Class
