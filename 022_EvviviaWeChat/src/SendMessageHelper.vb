
''' <summary>
''' Builds an outgoing message object from an API kind, a message type string, a mode number and a
''' dictionary of field values. GetSendMessage splits first on e_type, with ApiType.QY on one branch
''' and every other value on the other, and then on s_msgType. It sets the new object's payload only
''' when all the keys that payload needs are in the dictionary. The mode picks one of two mpnews
''' forms for QY, and otherwise picks a tag, user-list or plain recipient class. Unsupported types
''' return Nothing, so every caller has to check the result.
''' </summary>
Public NotInheritable Class SendMessageHelper

    ''' <summary>
    ''' Example: QY with the image type string and a dictionary mapping media_id to "m1" returns a
    ''' QYSendImage whose image.media_id is "m1". QY with the music type string returns Nothing.
    ''' </summary>
    Public Shared Function GetSendMessage(ByVal e_type As ApiType, ByVal s_msgType As String, Optional ByVal i_msgMode As Integer = 0, Optional ByVal d_tData As Dictionary(Of String, Object) = Nothing) As SendMessageBase
        ' A missing dictionary becomes an empty one, so the ContainsKey tests below need no null
        ' check. With no data, each supported type still returns an object, but no payload is
        ' assigned here.
        If d_tData Is Nothing Then
            d_tData = New Dictionary(Of String, Object)
        End If
        Select Case e_type
            Case ApiType.QY

                ' QY handles text, image, video, voice, file, news and mpnews. Music and any other
                ' string fall to Case Else and return Nothing.
                Select Case s_msgType
                    Case WeChatMessageType.text.ToString
                        Dim oSend As New QYSendText
                        If d_tData.ContainsKey("content") Then
                            ' The payload is replaced only when its key exists. A value that CType
                            ' cannot turn into a String throws rather than being skipped.
                            oSend.text = New SendText With {.content = CType(d_tData("content"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.image.ToString
                        Dim oSend As New QYSendImage
                        If d_tData.ContainsKey("media_id") Then
                            oSend.image = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.video.ToString
                        Dim oSend As New QYSendVideo
                        ' Video needs media_id, title and description together. If any one is
                        ' missing, the video payload is left unassigned rather than partly filled.
                        If d_tData.ContainsKey("media_id") AndAlso d_tData.ContainsKey("title") AndAlso d_tData.ContainsKey("description") Then
                            oSend.video = New SendVideo With {.media_id = CType(d_tData("media_id"), String), .title = CType(d_tData("title"), String), .description = CType(d_tData("description"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.voice.ToString
                        Dim oSend As New QYSendVoice
                        If d_tData.ContainsKey("media_id") Then
                            oSend.voice = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.file.ToString
                        Dim oSend As New QYSendFile
                        If d_tData.ContainsKey("media_id") Then
                            oSend.file = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.news.ToString
                        Dim oSend As New QYSendNews
                        If d_tData.ContainsKey("content") Then
                            ' For news, the content entry is JSON text parsed into a SendArticle
                            ' by ConvertHelper.FromJson, not a plain body as for text.
                            oSend.news = ConvertHelper.FromJson(Of SendArticle)(CType(d_tData("content"), String))
                        End If
                        Return oSend
                    Case WeChatMessageType.mpnews.ToString
                        ' With i_msgMode 0, the default, mpnews is sent by stored media id through
                        ' QYSendMpNewById. Any other value, such as 1, expects NewsArticles JSON
                        ' in content and builds QYSendMpNews.
                        If i_msgMode = 0 Then
                            Dim oSend As New QYSendMpNewById
                            If d_tData.ContainsKey("media_id") Then
                                oSend.mpnews = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                            End If
                            Return oSend
                        Else
                            Dim oSend As New QYSendMpNews
                            If d_tData.ContainsKey("content") Then
                                oSend.mpnews = ConvertHelper.FromJson(Of NewsArticles)(CType(d_tData("content"), String))
                            End If
                            Return oSend
                        End If
                    Case Else
                        Return Nothing
                End Select
            ' Every ApiType other than QY lands here. This branch adds music but has no file case,
            ' so file returns Nothing.
            Case Else
                Select Case s_msgType
                    Case WeChatMessageType.text.ToString
                        ' oSend has no declared type, so it is Object, and the .text assignment
                        ' below is resolved at run time on whichever class was chosen. Each of the
                        ' three classes must expose text.
                        Dim oSend
                        ' ByGroup and All share the tag class, ByUserList gets the user-list
                        ' class, and any other mode number gets the plain class. For example,
                        ' SendMode.ByUserList yields MPSendTextByUserList.
                        Select Case i_msgMode
                            Case SendMode.ByGroup, SendMode.All
                                oSend = New MPSendTextByTag
                            Case SendMode.ByUserList
                                oSend = New MPSendTextByUserList
                            Case Else
                                oSend = New MPSendText
                        End Select
                        If d_tData.ContainsKey("content") Then
                            oSend.text = New SendText With {.content = CType(d_tData("content"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.image.ToString
                        Dim oSend
                        Select Case i_msgMode
                            Case SendMode.ByGroup, SendMode.All
                                oSend = New MPSendImageByTag
                            Case SendMode.ByUserList
                                oSend = New MPSendImageByUserList
                            Case Else
                                oSend = New MPSendImage
                        End Select
                        If d_tData.ContainsKey("media_id") Then
                            oSend.image = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.video.ToString
                        Dim oSend
                        Select Case i_msgMode
                            Case SendMode.ByGroup, SendMode.All
                                oSend = New MPSendVideoByTag
                            Case SendMode.ByUserList
                                oSend = New MPSendVideoByUserList
                            Case Else
                                oSend = New MPSendVideo
                        End Select
                        If d_tData.ContainsKey("media_id") AndAlso d_tData.ContainsKey("title") AndAlso d_tData.ContainsKey("description") Then
                            oSend.video = New SendVideo With {.media_id = CType(d_tData("media_id"), String), .title = CType(d_tData("title"), String), .description = CType(d_tData("description"), String)}
                            ' thumb_media_id is optional and is applied only when the three
                            ' required video keys are present. It is assigned without CType, so
                            ' the late-bound setter converts it at run time.
                            If d_tData.ContainsKey("thumb_media_id") Then
                                oSend.video.thumb_media_id = d_tData("thumb_media_id")
                            End If
                        End If
                        Return oSend
                    Case WeChatMessageType.voice.ToString
                        Dim oSend
                        Select Case i_msgMode
                            Case SendMode.ByGroup, SendMode.All
                                oSend = New MPSendVoiceByTag
                            Case SendMode.ByUserList
                                oSend = New MPSendVoiceByUserList
                            Case Else
                                oSend = New MPSendVoice
                        End Select
                        If d_tData.ContainsKey("media_id") Then
                            oSend.voice = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.music.ToString
                        ' Music has no mode variants, so i_msgMode is ignored. All five keys must
                        ' be present, or the music payload stays unassigned.
                        Dim oSend As New MPSendMusic
                        If d_tData.ContainsKey("musicurl") AndAlso d_tData.ContainsKey("title") AndAlso d_tData.ContainsKey("description") AndAlso d_tData.ContainsKey("hqmusicurl") AndAlso d_tData.ContainsKey("thumb_media_id") Then
                            oSend.music = New SendMusic With {.musicurl = CType(d_tData("musicurl"), String), .title = CType(d_tData("title"), String), .description = CType(d_tData("description"), String), .hqmusicurl = CType(d_tData("hqmusicurl"), String), .thumb_media_id = CType(d_tData("thumb_media_id"), String)}
                        End If
                        Return oSend
                    Case WeChatMessageType.news.ToString
                        ' News likewise ignores i_msgMode and parses the content entry as
                        ' SendArticle JSON.
                        Dim oSend As New MPSendNews
                        If d_tData.ContainsKey("content") Then
                            oSend.news = ConvertHelper.FromJson(Of SendArticle)(CType(d_tData("content"), String))
                        End If
                        Return oSend
                    Case WeChatMessageType.mpnews.ToString
                        ' Unlike the QY branch, i_msgMode here chooses the recipient class, and
                        ' mpnews is filled only from media_id, never from article JSON.
                        Dim oSend
                        Select Case i_msgMode
                            Case SendMode.ByGroup, SendMode.All
                                oSend = New MPSendMpNewsByTag
                            Case SendMode.ByUserList
                                oSend = New MPSendMpNewsByUserList
                            Case Else
                                oSend = New MPSendMpNews
                        End Select
                        If d_tData.ContainsKey("media_id") Then
                            oSend.mpnews = New MediaID With {.media_id = CType(d_tData("media_id"), String)}
                        End If
                        Return oSend
                    ' Unknown type strings return Nothing, as in the QY branch.
                    Case Else
                        Return Nothing
                End Select
        End Select
    End Function

End Class
