' Job 5, users, tags and departments: followers (paged), remarks, tags and their members in
' batches, the blacklist; enterprise departments, members, tags, batch jobs, id conversion and
' OAuth2 user ids.
Imports Evvivia.WeChat
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class UserTests
    Inherits WeChatTest

    <Fact>
    Public Sub FollowersTagsAndBlacklist()
        ' This seeds 120 followers, o1 to o120.
        For i As Integer = 1 To 120
            Server.Follower("o" & i)
        Next
        Dim users = Controller(Of MPWeChatUserController)(ApiType.MP, ControllerTypeEnum.User)
        ' The count is checked against all 120 followers.
        Assert.Equal(120, users.GetUserList(Nothing, True).count)
        Assert.True(users.UpdateUserRemark("o7", "supplier").Success)
        Assert.Equal("supplier", CType(users.GetUserInfo("o7"), MPGetUserResult).remark)

        ' Tag members go 50 per call, the blacklist 20 per call.
        Dim tag = users.CreateTag("VIP").tag.id
        Dim ids = Enumerable.Range(1, 120).Select(Function(i) "o" & i).ToList()
        ' At 50 per call, adding 120 members takes three calls (50, 50 and 20). Deleting 60 takes
        ' two (50 and 10), which leaves 120 − 60 = 60.
        Assert.True(users.AddTagUsers(tag, ids).Success)
        Assert.True(users.DeleteTagUsers(tag, ids.Take(60).ToList()).Success)
        Assert.Equal(60, CType(users.GetTagUserList(tag, Nothing, True), MPGetTagUserListResult).count)
        Assert.Equal(60, CType(users.GetAllTags(), MmsgGetMpTagListResult).tags.Single().count)
        ' At 20 per call, 45 ids take three calls: 20, 20 and 5.
        Assert.True(users.BatchBlacklist(ids.Take(45).ToList()).Success)
        Assert.Equal(45, users.GetBlacklist(Nothing, True).count)
    End Sub

    <Fact>
    Public Sub DepartmentsMembersAndEnterpriseTags()
        Dim qy = Controller(Of QYWeChatUserController)(ApiType.QY, ControllerTypeEnum.User)
        ' Company is given id 1 under parent 0, and Sales then hangs under parent 1.
        Assert.Equal(1, qy.CreateDepartment("Company", 0, i_id:=1).id)
        Dim sales = qy.CreateDepartment("Sales", 1, 5).id
        ' Parent 99 does not exist, so the department is refused with 60004.
        Assert.Equal(60004, CInt(qy.CreateDepartment("Lost", 99).errcode))
        Assert.Equal({"Company", "Sales"}, qy.GetDepartmentList(1).department.Select(Function(d) d.name))
        Assert.True(qy.CreateUser(New QYWeChatUser With {.userid = "u1", .name = "Li", .department = New List(Of Integer) From {sales}}.ToJson(True)).Success)
        Assert.Equal("Li", qy.GetDepartmentUserList(sales).userlist.Single().name)
        ' Sales still holds u1, so deleting it fails with 60005.
        Assert.Equal(60005, CInt(qy.DeleteDepartment(sales).errcode))

        ' Tags report the members they do not know.
        Dim tag = qy.CreateTag("Ops").tagid
        ' Only u1 is added to the tag; the unknown "ghost" comes back as the invalidlist text.
        Assert.Equal("ghost", CType(qy.AddTagUsers(tag, New List(Of String) From {"u1", "ghost"}), QyTagUsersResult).invalidlist)
        Assert.Equal("u1", CType(qy.GetTagUserList(tag), GetTagUsersResult).userlist.Single().userid)

        ' A batch job takes over the members of an uploaded file.
        Dim csv = IO.Path.GetTempFileName()
        ' The file has a header row, then members u2 and u3, both in Sales. It is uploaded as a
        ' temporary file, and its media id starts the batch job.
        IO.File.WriteAllText(csv, "姓名,帐号,部门" & vbCrLf & "Wang,u2," & sales & vbCrLf & "Zhao,u3," & sales & vbCrLf)
        Dim media = Controller(Of QYWeChatMediaController)(ApiType.QY, ControllerTypeEnum.Media).UpLoadTemp(UploadMediaTypeEnum.file, csv).media_id
        Dim job = qy.GetBatchJobInfo(qy.BatchSynUser(media).jobid)
        Assert.Equal((3, 2), (job.status, job.total))
        ' After the job, Sales holds u1, u2 and u3.
        Assert.Equal(3, qy.GetDepartmentUserDetailList(sales).userlist.Count)

        ' The server turns userid u2 into openid "ou2".
        Assert.Equal("ou2", qy.UserIDConvertToOpenID("u2", 7).openid)
        Server.Codes("c9") = "u3"
        Assert.Equal("u3", qy.GetOauth2UserID("c9"))

        ' Members are deleted 200 per call.
        Server.Members.AddRange(Enumerable.Range(1, 450).Select(Function(i) New JObject(New JProperty("userid", "m" & i), New JProperty("department", New JArray(sales)))))
        ' At 200 per call, 450 deletions take three calls: 200, 200 and 50. Only u1, u2 and u3
        ' remain afterwards.
        Assert.True(qy.BatchDeleteUser(Enumerable.Range(1, 450).Select(Function(i) "m" & i).ToList()).Success)
        Assert.Equal(3, Server.Members.Count)
    End Sub
End Class
