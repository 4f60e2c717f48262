''' <summary>
''' Declares public-account calls for QR codes, short URLs and user, article, message and interface
''' statistics, each taking an access token as its first argument. The constructor is protected, so
''' callers obtain instances through the shared GetWeChatCommonApi factory, which maps every ApiType
''' except QY to a new MPWeChatCommonApi.
''' </summary>
Friend MustInherit Class WeChatCommonApi
  Inherits WeChatApi


  Public Shared Function GetWeChatCommonApi(ByVal type As ApiType) As WeChatCommonApi
    Select Case type
      Case ApiType.QY
        ' Enterprise accounts lack these calls, so a QY request throws instead of returning an
        ' instance, and callers must catch it or avoid passing QY.
        Throw New NotImplementedException("企业号没有此用法！")

      ' Case Else catches every non-QY value, so any ApiType member added later also receives the
      ' public-account implementation.
      Case Else
        Return New MPWeChatCommonApi
    End Select
  End Function

  '用户接口
  Public MustOverride Function CreateQrcode(ByVal s_access_token As String, ByVal action_name As QrCodeActionEnum, ByVal scene_id As String, Optional ByVal expire_seconds As Integer = 30) As CreateQrCodeResult
  Public MustOverride Function GetQrcode(ByVal s_access_token As String, ByVal ticket As String) As MmsgDownMediaResult
  Public MustOverride Function TrunToShorturl(ByVal s_access_token As String, ByVal long_url As String, Optional action As String = "long2short") As TrunToShortUrlResult

  '统计
  Public MustOverride Function GetUserSummary(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserSummaryResult
  Public MustOverride Function GetUserCumulate(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserCumulateResult
  Public MustOverride Function GetArticleSummary(ByVal s_access_token As String, ByVal d_date As Date) As GetArticleSummaryResult
  Public MustOverride Function GetArticleTotal(ByVal s_access_token As String, ByVal d_date As Date) As GetArticleTotalResult
  ''' <summary>
  ''' The date-range read summary shares GetUserReadHourResult with the hourly variant below.
  ''' </summary>
  Public MustOverride Function GetUserRead(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserReadHourResult
  Public MustOverride Function GetUserReadHour(ByVal s_access_token As String, ByVal d_date As Date) As GetUserReadHourResult
  Public MustOverride Function GetUserShare(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date) As GetUserShareResult
  ''' <summary>
  ''' Hourly share data reuses GetUserShareResult, the same type as the date-range call.
  ''' </summary>
  Public MustOverride Function GetUserShareHour(ByVal s_access_token As String, ByVal d_date As Date) As GetUserShareResult
  Public MustOverride Function GetUpstreamMsgData(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date, ByVal e_upstreatype As UpstreaMsgEnum) As GetUpstreamMsgResult
  Public MustOverride Function GetInterfaceData(ByVal s_access_token As String, ByVal begindate As Date, ByVal enddate As Date, Optional ByVal b_ishour As Boolean = False) As GetInterfaceResult
  Public MustOverride Function ClearQuota(ByVal s_access_token As String, ByVal appid As String) As MmsgResult


  Protected Sub New()

  End Sub
End Class
