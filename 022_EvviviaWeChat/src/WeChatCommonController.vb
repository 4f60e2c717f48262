''' <summary>
''' Wraps the common WeChat services for one account: callback IPs, QR codes, short links, quota
''' reset and a set of statistics queries. Each method gets the API object from
''' WeChatCommonApi.GetWeChatCommonApi(Me.Type) and passes Me.AccessToken, so the subclass's Type
''' decides which API kind is called. Type, ID, Secrect and AccessToken are inherited from
''' WeChatController. The statistics methods first run CheckDate, then split the range into
''' fixed-size windows, single days or months, and call the API once per piece. Rows from each later
''' piece that succeeds are appended to the first result's list. GetCommonController picks the
''' subclass.
''' </summary>
Public MustInherit Class WeChatCommonController
    Inherits WeChatController
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Public Overridable Function GetCallbackIP() As GetCallbackIPResult
        ' Unlike the other methods, this goes through the access-token API, which is built from
        ' Type, ID and Secrect.
        Return WeChatAccessTokenApi.GetWeChatAccessTokenApi(Me.Type, Me.ID, Me.Secrect).GetCallbackIP(Me.AccessToken)
    End Function
    ''' <summary>
    ''' The expiry defaults to 30 seconds. It is passed through unchanged, whatever QR action is
    ''' chosen.
    ''' </summary>
    Public Overridable Function CreateQrcode(action_name As QrCodeActionEnum, scene_id As String, Optional expire_seconds As Integer = 30) As CreateQrCodeResult
        Return WeChatCommonApi.GetWeChatCommonApi(Me.Type).CreateQrcode(Me.AccessToken, action_name, scene_id, expire_seconds)
    End Function
    Public Overridable Function GetQrcode(ticket As String) As MmsgDownMediaResult
        Return WeChatCommonApi.GetWeChatCommonApi(Me.Type).GetQrcode(Me.AccessToken, ticket)
    End Function
    ''' <summary>
    ''' Combines creation and download: it creates the QR code, then fetches its image by the
    ''' returned ticket.
    ''' </summary>
    Public Overridable Function GetQrcode(action_name As QrCodeActionEnum, scene_id As String, Optional expire_seconds As Integer = 30) As MmsgDownMediaResult
        Dim o_createresult = Me.CreateQrcode(action_name, scene_id, expire_seconds)
        ' The download runs only when creation succeeded, because the ticket is needed for it.
        If o_createresult.Success Then
            Return WeChatCommonApi.GetWeChatCommonApi(Me.Type).GetQrcode(Me.AccessToken, o_createresult.ticket)
        Else
            ' On failure, the creation error code and message are copied into a download result,
            ' so callers see a single result type either way.
            Return New MmsgDownMediaResult With {.errcode = o_createresult.errcode, .errmsg = o_createresult.errmsg}
        End If
    End Function
    ''' <summary>
    ''' The action defaults to "long2short" and is forwarded unchanged.
    ''' </summary>
    Public Overridable Function TrunToShorturl(long_url As String, Optional action As String = "long2short") As TrunToShortUrlResult
        Return WeChatCommonApi.GetWeChatCommonApi(Me.Type).TrunToShorturl(Me.AccessToken, long_url, action)
    End Function
    ''' <summary>
    ''' Returns a Result filled with an error when the range is rejected, or Nothing when it is
    ''' accepted. Callers return any non-Nothing value at once. The Of Result type lets the error
    ''' come back as each caller's own result type. The daycount argument is not read.
    ''' </summary>
    Private Function CheckDate(Of Result As {New, MmsgResult})(begindate As Date, enddate As Date, daycount As Integer) As MmsgResult
        ' Rejects any range that ends today or later. Only ranges that end by yesterday pass.
        If enddate >= Date.Today Then
            Dim o_result As New Result
            o_result.errcode = ReturnCode.UnknowError
            o_result.errmsg = "不能查询大于或等于今天的数据！"
            Return o_result
        End If
        ' A range that ends before it begins is rejected. When begin equals end, the range is one
        ' day and passes.
        If enddate < begindate Then
            Dim o_result As New Result
            o_result.errcode = ReturnCode.UnknowError
            o_result.errmsg = "结束日期不能小于开始日期！"
            Return o_result
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Queries in windows of seven days. For example, begin D and end D+15 give windows D..D+6,
    ''' D+7..D+13 and D+14..D+15, which is three calls.
    ''' </summary>
    Public Overridable Function GetUserSummary(begindate As Date, enddate As Date) As GetUserSummaryResult
        Dim o_summaryresult As GetUserSummaryResult = CheckDate(Of GetUserSummaryResult)(begindate, enddate, 7)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult

        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        Dim d_begindate = begindate
        ' AddDays(6) makes the first window hold seven days, counting both ends.
        Dim d_enddate = begindate.AddDays(6)
        ' The window is cut back to enddate, so a short range needs only one call.
        If d_enddate > enddate Then d_enddate = enddate

        o_summaryresult = o_wechatapi.GetUserSummary(s_accesstoken, d_begindate, d_enddate)
        ' If the first call fails, its error result is returned and no more windows are queried.
        If o_summaryresult.Success Then
            ' Loops until the last window reaches enddate. Each window starts the day after the
            ' previous one ended, so no day is repeated or skipped.
            While d_enddate < enddate
                d_begindate = d_enddate.AddDays(1)
                d_enddate = d_begindate.AddDays(6)
                If d_enddate > enddate Then d_enddate = enddate
                '这里要把上一个结果加上
                Dim o_tempresult = o_wechatapi.GetUserSummary(s_accesstoken, d_begindate, d_enddate)
                ' A later window that fails is skipped. Its rows are left out, and the returned
                ' result still reports the first call's success.
                If o_tempresult.Success Then
                    ' Capacity is set to the combined size before AddRange so the list grows once.
                    ' The new value is never below Count.
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + o_tempresult.list.Count
                    o_summaryresult.list.AddRange(o_tempresult.list)
                End If
            End While

        End If
        Return o_summaryresult
    End Function
    Public Overridable Function GetUserCumulate(begindate As Date, enddate As Date) As GetUserCumulateResult
        Dim o_summaryresult As GetUserCumulateResult = CheckDate(Of GetUserCumulateResult)(begindate, enddate, 7)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult


        ' Uses the same seven-day windows as GetUserSummary, with the width held in i_days.
        Dim i_days = 6
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        Dim d_begindate = begindate
        Dim d_enddate = begindate.AddDays(i_days)
        If d_enddate > enddate Then d_enddate = enddate

        o_summaryresult = o_wechatapi.GetUserCumulate(s_accesstoken, d_begindate, d_enddate)
        If o_summaryresult.Success Then
            While d_enddate < enddate
                d_begindate = d_enddate.AddDays(1)
                d_enddate = d_begindate.AddDays(i_days)
                If d_enddate > enddate Then d_enddate = enddate
                '这里要把上一个结果加上
                Dim o_tempresult = o_wechatapi.GetUserCumulate(s_accesstoken, d_begindate, d_enddate)
                If o_tempresult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + o_tempresult.list.Count
                    o_summaryresult.list.AddRange(o_tempresult.list)
                End If
            End While

        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' Queries one day per call, from begindate to enddate inclusive. For example, a range from D
    ''' to D+2 makes three calls.
    ''' </summary>
    Public Overridable Function GetArticleSummary(begindate As Date, enddate As Date) As GetArticleSummaryResult
        Dim o_summaryresult As GetArticleSummaryResult = CheckDate(Of GetArticleSummaryResult)(begindate, enddate, 1)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        ' The first day's result is the one that collects every later day's rows.
        o_summaryresult = o_wechatapi.GetArticleSummary(s_accesstoken, begindate)
        If o_summaryresult.Success Then
            Dim d = begindate.AddDays(1)
            ' The loop runs through enddate itself, because the comparison is <=.
            While d <= enddate
                Dim dResult = o_wechatapi.GetArticleSummary(s_accesstoken, d)
                If dResult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                    o_summaryresult.list.AddRange(dResult.list)
                End If
                d = d.AddDays(1)
            End While

        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' Follows the same day-by-day pattern as GetArticleSummary, through the total-statistics call.
    ''' </summary>
    Public Overridable Function GetArticleTotal(begindate As Date, enddate As Date) As GetArticleTotalResult
        Dim o_summaryresult As GetArticleTotalResult = CheckDate(Of GetArticleTotalResult)(begindate, enddate, 1)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        o_summaryresult = o_wechatapi.GetArticleTotal(s_accesstoken, begindate)
        If o_summaryresult.Success Then
            Dim d = begindate.AddDays(1)
            While d <= enddate
                Dim dResult = o_wechatapi.GetArticleTotal(s_accesstoken, d)
                If dResult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                    o_summaryresult.list.AddRange(dResult.list)
                End If
                d = d.AddDays(1)
            End While
        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' Queries in three-day windows, because i_days is 2 and both ends are counted. For example, D
    ''' to D+6 gives D..D+2, D+3..D+5 and D+6..D+6.
    ''' </summary>
    Public Overridable Function GetUserRead(begindate As Date, enddate As Date) As GetUserReadHourResult
        Dim o_summaryresult As GetUserReadHourResult = CheckDate(Of GetUserReadHourResult)(begindate, enddate, 3)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult

        Dim i_days = 2
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        Dim d_begindate = begindate
        Dim d_enddate = begindate.AddDays(i_days)
        If d_enddate > enddate Then d_enddate = enddate

        o_summaryresult = o_wechatapi.GetUserRead(s_accesstoken, d_begindate, d_enddate)
        If o_summaryresult.Success Then
            While d_enddate < enddate
                d_begindate = d_enddate.AddDays(1)
                d_enddate = d_begindate.AddDays(i_days)
                If d_enddate > enddate Then d_enddate = enddate
                '这里要把上一个结果加上
                Dim o_tempresult = o_wechatapi.GetUserRead(s_accesstoken, d_begindate, d_enddate)
                If o_tempresult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + o_tempresult.list.Count
                    o_summaryresult.list.AddRange(o_tempresult.list)
                End If
            End While
        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' Queries one day per call and merges the lists, as GetArticleSummary does.
    ''' </summary>
    Public Overridable Function GetUserReadHour(begindate As Date, enddate As Date) As GetUserReadHourResult
        Dim o_summaryresult As GetUserReadHourResult = CheckDate(Of GetUserReadHourResult)(begindate, enddate, 1)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        o_summaryresult = o_wechatapi.GetUserReadHour(s_accesstoken, begindate)
        If o_summaryresult.Success Then
            Dim d = begindate.AddDays(1)
            While d <= enddate
                Dim dResult = o_wechatapi.GetUserReadHour(s_accesstoken, d)
                If dResult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                    o_summaryresult.list.AddRange(dResult.list)
                End If
                d = d.AddDays(1)
            End While

        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' Queries in seven-day windows, as GetUserSummary does.
    ''' </summary>
    Public Overridable Function GetUserShare(begindate As Date, enddate As Date) As GetUserShareResult
        Dim o_summaryresult As GetUserShareResult = CheckDate(Of GetUserShareResult)(begindate, enddate, 7)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult
        Dim i_days = 6
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        Dim d_begindate = begindate
        Dim d_enddate = begindate.AddDays(i_days)
        If d_enddate > enddate Then d_enddate = enddate

        o_summaryresult = o_wechatapi.GetUserShare(s_accesstoken, d_begindate, d_enddate)
        If o_summaryresult.Success Then
            While d_enddate < enddate
                d_begindate = d_enddate.AddDays(1)
                d_enddate = d_begindate.AddDays(i_days)
                If d_enddate > enddate Then d_enddate = enddate
                '这里要把上一个结果加上
                Dim o_tempresult = o_wechatapi.GetUserShare(s_accesstoken, d_begindate, d_enddate)
                If o_tempresult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + o_tempresult.list.Count
                    o_summaryresult.list.AddRange(o_tempresult.list)
                End If
            End While
        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' Queries one day per call, using the hourly share query.
    ''' </summary>
    Public Overridable Function GetUserShareHour(begindate As Date, enddate As Date) As GetUserShareResult
        Dim o_summaryresult As GetUserShareResult = CheckDate(Of GetUserShareResult)(begindate, enddate, 1)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        o_summaryresult = o_wechatapi.GetUserShareHour(s_accesstoken, begindate)
        If o_summaryresult.Success Then
            Dim d = begindate.AddDays(1)
            While d <= enddate
                Dim dResult = o_wechatapi.GetUserShareHour(s_accesstoken, d)
                If dResult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                    o_summaryresult.list.AddRange(dResult.list)
                End If
                d = d.AddDays(1)
            End While

        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' The window size depends on e_upstreatype. Hour makes one call per day. Month and DistMonth
    ''' make one call per calendar month. Normal uses 7-day windows, Dist uses 15-day windows and
    ''' any other value uses 29-day windows.
    ''' </summary>
    Public Overridable Function GetUpstreamMsgData(begindate As Date, enddate As Date, e_upstreatype As UpstreaMsgEnum) As GetUpstreamMsgResult
        Dim o_summaryresult As GetUpstreamMsgResult = CheckDate(Of GetUpstreamMsgResult)(begindate, enddate, 1)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult


        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        Dim i_days = 0


        Select Case e_upstreatype
            ' Each call passes the same day as both begin and end.
            Case UpstreaMsgEnum.Hour
                o_summaryresult = o_wechatapi.GetUpstreamMsgData(s_accesstoken, begindate, begindate, e_upstreatype)
                If o_summaryresult.Success Then
                    Dim d = begindate.AddDays(1)
                    While d <= enddate
                        Dim dResult = o_wechatapi.GetUpstreamMsgData(s_accesstoken, d, d, e_upstreatype)
                        If dResult.Success Then
                            o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                            o_summaryresult.list.AddRange(dResult.list)
                        End If
                        d = d.AddDays(1)
                    End While
                End If
                Return o_summaryresult
            Case UpstreaMsgEnum.Month, UpstreaMsgEnum.DistMonth
                ' Both ends are moved to the first day of their month, so a range from mid-month D
                ' to two months later gives three calls, one per month start.
                Dim d_begindate = New Date(begindate.Year, begindate.Month, 1)
                Dim d_enddate = New Date(enddate.Year, enddate.Month, 1)
                o_summaryresult = o_wechatapi.GetUpstreamMsgData(s_accesstoken, d_begindate, d_begindate, e_upstreatype)
                If o_summaryresult.Success Then
                    d_begindate = d_begindate.AddMonths(1)
                    ' The loop includes the month that holds enddate, because the comparison is <=
                    ' on first-of-month dates.
                    While d_begindate <= d_enddate
                        Dim dResult = o_wechatapi.GetUpstreamMsgData(s_accesstoken, d_begindate, d_begindate, e_upstreatype)
                        If dResult.Success Then
                            o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                            o_summaryresult.list.AddRange(dResult.list)
                        End If
                        d_begindate = d_begindate.AddMonths(1)
                    End While
                End If
                Return o_summaryresult
            ' The Normal, Dist and Else cases only set the window width. They then fall through to
            ' the shared windowed loop below.
            Case UpstreaMsgEnum.Normal
                i_days = 6
            Case UpstreaMsgEnum.Dist
                i_days = 14
            Case Else
                i_days = 28
        End Select

        ' Uses the same windowed merge as GetUserSummary, sized by i_days.
        Dim d_begindate1 = begindate
        Dim d_enddate1 = begindate.AddDays(i_days)
        If d_enddate1 > enddate Then d_enddate1 = enddate

        o_summaryresult = o_wechatapi.GetUpstreamMsgData(s_accesstoken, d_begindate1, d_enddate1, e_upstreatype)
        If o_summaryresult.Success Then
            While d_enddate1 < enddate
                d_begindate1 = d_enddate1.AddDays(1)
                d_enddate1 = d_begindate1.AddDays(i_days)
                If d_enddate1 > enddate Then d_enddate1 = enddate
                '这里要把上一个结果加上
                Dim o_tempresult = o_wechatapi.GetUpstreamMsgData(s_accesstoken, d_begindate1, d_enddate1, e_upstreatype)
                If o_tempresult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + o_tempresult.list.Count
                    o_summaryresult.list.AddRange(o_tempresult.list)
                End If
            End While

        End If
        Return o_summaryresult
    End Function
    ''' <summary>
    ''' The hourly mode makes one call per day. Otherwise the range is split into 30-day windows.
    ''' </summary>
    Public Overridable Function GetInterfaceData(begindate As Date, enddate As Date, Optional b_ishour As Boolean = False) As GetInterfaceResult
        Dim i_days = 30
        Dim o_summaryresult As GetInterfaceResult = CheckDate(Of GetInterfaceResult)(begindate, enddate, i_days)
        If o_summaryresult IsNot Nothing Then Return o_summaryresult
        Dim o_wechatapi = WeChatCommonApi.GetWeChatCommonApi(Me.Type)
        Dim s_accesstoken = Me.AccessToken
        ' The hourly branch returns from inside the If, so the windowed code below runs only for
        ' daily data.
        If b_ishour Then
            o_summaryresult = o_wechatapi.GetInterfaceData(s_accesstoken, begindate, begindate, True)
            If o_summaryresult.Success Then
                Dim d = begindate.AddDays(1)
                While d <= enddate
                    Dim dResult = o_wechatapi.GetInterfaceData(s_accesstoken, d, d, True)
                    If dResult.Success Then
                        o_summaryresult.list.Capacity = o_summaryresult.list.Count + dResult.list.Count
                        o_summaryresult.list.AddRange(dResult.list)
                    End If
                    d = d.AddDays(1)
                End While

            End If
            Return o_summaryresult
        End If
        ' With i_days set to 29, each window holds 30 days, counting both ends. For example, a
        ' 45-day range gives two calls of 30 and 15 days.
        i_days = 29
        Dim d_begindate = begindate
        Dim d_enddate = begindate.AddDays(i_days)
        If d_enddate > enddate Then d_enddate = enddate

        o_summaryresult = o_wechatapi.GetInterfaceData(s_accesstoken, d_begindate, d_enddate, False)
        If o_summaryresult.Success Then
            While d_enddate < enddate
                d_begindate = d_enddate.AddDays(1)
                d_enddate = d_begindate.AddDays(i_days)
                If d_enddate > enddate Then d_enddate = enddate
                '这里要把上一个结果加上
                Dim o_tempresult = o_wechatapi.GetInterfaceData(s_accesstoken, d_begindate, d_enddate, False)
                If o_tempresult.Success Then
                    o_summaryresult.list.Capacity = o_summaryresult.list.Count + o_tempresult.list.Count
                    o_summaryresult.list.AddRange(o_tempresult.list)
                End If
            End While

        End If
        Return o_summaryresult
    End Function
    Public Overridable Function ClearQuota() As MmsgResult
        ' Passes the account ID together with the token.
        Return WeChatCommonApi.GetWeChatCommonApi(Me.Type).ClearQuota(Me.AccessToken, Me.ID)
    End Function
    ''' <summary>
    ''' ApiType.QY gives the QY subclass. Every other value gives the MP subclass.
    ''' </summary>
    Public Shared Function GetCommonController(Type As ApiType, o_publicnoinfo As WeChatPublicNoInfo) As WeChatCommonController
        Select Case Type
            Case ApiType.QY
                Return New QYWeChatCommonController(o_publicnoinfo)
            Case Else
                Return New MPWeChatCommonController(o_publicnoinfo)
        End Select
    End Function
End Class
''' <summary>
''' Fixes Type to MP, so every inherited call uses the MP common API.
''' </summary>
Public Class MPWeChatCommonController
    Inherits WeChatCommonController
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property
End Class
''' <summary>
''' Fixes Type to QY, so every inherited call uses the QY common API.
''' </summary>
Public Class QYWeChatCommonController
    Inherits WeChatCommonController
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

End Class
