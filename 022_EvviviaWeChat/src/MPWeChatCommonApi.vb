''' <summary>
''' 公众号的二维码、短链接、接口配额与数据统计接口
''' </summary>
Friend Class MPWeChatCommonApi
    Inherits WeChatCommonApi

    ''' <summary>
    ''' Fixes this implementation to the public-account (MP) API.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    Public Overrides Function CreateQrcode(ByVal s_access_token As String, ByVal action_name As QrCodeActionEnum, ByVal scene_id As String, Optional ByVal expire_seconds As Integer = 30) As CreateQrCodeResult
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/qrcode/create?access_token={0}", s_access_token)
        ' QR_LIMIT_STR_SCENE sends scene_id as text under scene_str; any other action sends it as
        ' a number under scene_id, so non-numeric text there makes CInt throw
        ' InvalidCastException.
        Dim scene As Object = If(action_name = QrCodeActionEnum.QR_LIMIT_STR_SCENE, New With {.scene_str = scene_id}, New With {.scene_id = CInt(scene_id)})
        ' expire_seconds is always sent, 30 by default, and action_name is the enum member's name;
        ' for QR_LIMIT_STR_SCENE with "abc" the body is shaped like
        ' {"expire_seconds":30,"action_name":"QR_LIMIT_STR_SCENE","action_info":{"scene":{"scene_str":"abc"}}}.
        Dim s_param As String = ConvertHelper.ToJson(New With {.expire_seconds = expire_seconds, .action_name = action_name.ToString, .action_info = New With {.scene = scene}})
        ' The POST reply is deserialized straight into CreateQrCodeResult; no status check is made
        ' here.
        Return ConvertHelper.FromJson(Of CreateQrCodeResult)(RequestUtility.HttpPost(url, s_param))
    End Function

    Public Overrides Function GetQrcode(ByVal s_access_token As String, ByVal ticket As String) As MmsgDownMediaResult
        ' This endpoint takes the ticket instead of an access token; escaping keeps characters
        ' such as + or / intact in the query.
        Dim url As String = String.Format("https://mp.weixin.qq.com/cgi-bin/showqrcode?ticket={0}", Uri.EscapeDataString(ticket))
        Dim result As New MmsgDownMediaResult
        Dim s = RequestUtility.Download(url, result.Filename, result.FileBytes, WeChatMediaApi.TimeOut)
        ' A reply text containing "errcode" is taken as an error and parsed as JSON, so a new
        ' result replaces the one passed to Download.
        If s.Contains("errcode") Then Return ConvertHelper.FromJson(Of MmsgDownMediaResult)(s)
        Return result
    End Function

    ''' <summary>
    ''' action defaults to long2short and is sent with long_url in the JSON body.
    ''' </summary>
    Public Overrides Function TrunToShorturl(ByVal s_access_token As String, ByVal long_url As String, Optional action As String = "long2short") As TrunToShortUrlResult
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/shorturl?access_token={0}", s_access_token)
        Return ConvertHelper.FromJson(Of TrunToShortUrlResult)(RequestUtility.HttpPost(url, ConvertHelper.ToJson(New With {.action = action, .long_url = long_url})))
    End Function

    ''' <summary>
    ''' 数据统计接口（datacube），日期为 yyyy-MM-dd
    ''' </summary>
    Private Function Datacube(Of T)(ByVal s_name As String, ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As T
        ' s_name is the datacube endpoint name placed in the path, so getusersummary gives
        ' .../datacube/getusersummary?access_token=...
        Dim url As String = String.Format("https://api.weixin.qq.com/datacube/{0}?access_token={1}", s_name, s_access_token)
        ' Any time of day on begindate and enddate is dropped by the format.
        Dim s_param As String = ConvertHelper.ToJson(New With {.begin_date = begindate.ToString("yyyy-MM-dd"), .end_date = enddate.ToString("yyyy-MM-dd")})
        ' T is the type the reply is deserialized into; each public method below picks both the
        ' endpoint and T.
        Return ConvertHelper.FromJson(Of T)(RequestUtility.HttpPost(url, s_param))
    End Function

    Public Overrides Function GetUserSummary(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserSummaryResult
        Return Datacube(Of GetUserSummaryResult)("getusersummary", s_access_token, begindate, enddate)
    End Function

    Public Overrides Function GetUserCumulate(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserCumulateResult
        Return Datacube(Of GetUserCumulateResult)("getusercumulate", s_access_token, begindate, enddate)
    End Function

    Public Overrides Function GetArticleSummary(ByVal s_access_token As String, ByVal d_date As Date) As GetArticleSummaryResult
        ' Single-day reports pass the same date as both begin and end.
        Return Datacube(Of GetArticleSummaryResult)("getarticlesummary", s_access_token, d_date, d_date)
    End Function

    Public Overrides Function GetArticleTotal(ByVal s_access_token As String, ByVal d_date As Date) As GetArticleTotalResult
        Return Datacube(Of GetArticleTotalResult)("getarticletotal", s_access_token, d_date, d_date)
    End Function

    ''' <summary>
    ''' Daily reads share GetUserReadHourResult with the hourly call below.
    ''' </summary>
    Public Overrides Function GetUserRead(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserReadHourResult
        Return Datacube(Of GetUserReadHourResult)("getuserread", s_access_token, begindate, enddate)
    End Function

    Public Overrides Function GetUserReadHour(ByVal s_access_token As String, ByVal d_date As Date) As GetUserReadHourResult
        Return Datacube(Of GetUserReadHourResult)("getuserreadhour", s_access_token, d_date, d_date)
    End Function

    Public Overrides Function GetUserShare(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserShareResult
        Return Datacube(Of GetUserShareResult)("getusershare", s_access_token, begindate, enddate)
    End Function

    Public Overrides Function GetUserShareHour(ByVal s_access_token As String, ByVal d_date As Date) As GetUserShareResult
        Return Datacube(Of GetUserShareResult)("getusersharehour", s_access_token, d_date, d_date)
    End Function

    Public Overrides Function GetUpstreamMsgData(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date, ByVal e_upstreatype As UpstreaMsgEnum) As GetUpstreamMsgResult
        ' The enum's integer value indexes this array, so its members must map in this order from
        ' 0 to 6; value 2 selects getupstreammsgweek, and a value outside 0 to 6 throws
        ' IndexOutOfRangeException.
        Dim names() As String = {"getupstreammsg", "getupstreammsghour", "getupstreammsgweek", "getupstreammsgmonth", "getupstreammsgdist", "getupstreammsgdistweek", "getupstreammsgdistmonth"}
        Return Datacube(Of GetUpstreamMsgResult)(names(e_upstreatype), s_access_token, begindate, enddate)
    End Function

    Public Overrides Function GetInterfaceData(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date, Optional ByVal b_ishour As Boolean = False) As GetInterfaceResult
        ' b_ishour picks the hourly getinterfacesummaryhour endpoint; otherwise the daily
        ' getinterfacesummary is used.
        Return Datacube(Of GetInterfaceResult)(If(b_ishour, "getinterfacesummaryhour", "getinterfacesummary"), s_access_token, begindate, enddate)
    End Function

    Public Overrides Function ClearQuota(ByVal s_access_token As String, ByVal appid As String) As MmsgResult
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/clear_quota?access_token={0}", s_access_token)
        ' Unlike the datacube calls, the body carries only the appid whose quota is reset.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(url, ConvertHelper.ToJson(New With {.appid = appid})))
    End Function
End Class
