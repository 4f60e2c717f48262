' Reads a schema text file from the project's Attachments folder and creates each listed table
' that is neither loaded nor present on the Dingdan connection. It then adds each listed column
' that the loaded table lacks and refills that table. Each record is
' TableName/Col(Type)|Col(Type)..., and String columns carry a size as String,Size. Option Compare
' Text makes the type checks below, including Like, ignore case.
Option Compare Text
Imports Evvivia

Public Module UserCode

    ''' <summary>
    ''' Returns Nothing because no value is assigned; its effect is the schema change and the file
    ''' deletion.
    ''' </summary>
    Public Function AtqT1QMo3prx7K5YW(ByVal Args() As Object)

        Dim schemaFile As String = ProjectPath + "\Attachments\addtable.txt"
        ' When the file is absent nothing happens; once all records are applied it is deleted
        ' permanently, so each file is applied once.
        If FileSys.FileExists(schemaFile) Then

            ' Encoding.Default decodes with the machine's ANSI code page, so the file must be
            ' saved in that encoding.
            Dim str As String = FileSys.ReadAllText(schemaFile, System.Text.Encoding.Default)


            ' Line breaks become record separators, and the full-width comma becomes a comma so the
            ' size split below finds it. ChrW(&HFF0C) is that comma on every machine; Chr(-23636)
            ' named it by its GBK code and failed where the ANSI code page is not 936.
            str = str.Replace(vbLf, "").Replace(vbCr, ";").Replace(ChrW(&HFF0C), ",")


            ' The empty record after a closing line break is skipped.
            Dim A() As String = str.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)

            For I = 0 To A.Length - 1

                ' s(0) is the table name and s(1) the column list.
                Dim s() As String = A(I).Split("/")

                Dim ADO As New ADOXBuilder
                '先新建表

                If DataTables.Contains(s(0)) = False Then

                    ' A table is created only when it is neither loaded nor among the connection's
                    ' tables; either way it is then loaded so its DataCols can be checked below.
                    If Connections("Dingdan").GetTableNames.Contains(s(0)) = False Then

                        '建立数据表
                        ADO.Open()
                        Dim TB As ADOXTable = ADO.NewTable(s(0))
                        ADO.AddTable(TB, True, True)

                        ADO.Close()
                    End If

                    '载入数据表
                    DataTables.Load(s(0))


                End If


                '追加字段
                ADO = New ADOXBuilder
                ADO.Open()

                Dim s1() As String = s(1).Split("|")

                '重载表属性对象
                Dim tb1 As ADOXTable = ADO.Tables(s(0))

                For I1 As Integer = 0 To s1.Length - 1

                    ' Only columns whose name, the text before "(", is not already in the loaded
                    ' table are added, so rerunning a record adds nothing twice.
                    If (DataTables(s(0)).DataCols.Contains(s1(I1).Split("(")(0))) = False Then
                        '当列不存在时建立一个新列

                        Dim size As Integer
                        ' For "Name(String,20)" the type text is "String,20", which matches
                        ' String*, and the part after the comma gives size 20.
                        If s1(I1).Split("(")(1).Split(")")(0) Like "String*" Then
                            size = s1(I1).Split("(")(1).Split(")")(0).Split(",")(1)
                            tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.Text, size)
                        Else
                            ' Type names outside this list add no column and raise no error.
                            If s1(I1).Split("(")(1).Split(")")(0) = "DateTime" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.DateTime)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Byte" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.UnsignedTinyInt)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Short" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.SmallInt)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Integer" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.Integer)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Single" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.Real)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Double" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.Double)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Decimal" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.Currency)
                            End If
                            ' 备注 maps to a long text column.
                            If s1(I1).Split("(")(1).Split(")")(0) = "备注" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.LongText)
                            End If
                            If s1(I1).Split("(")(1).Split(")")(0) = "Boolean" Then
                                tb1.AddColumn(s1(I1).Split("(")(0), ADOXType.BoolInt)
                            End If
                        End If

                    End If

                Next

                '释放资源
                tb1 = Nothing
                ADO.Close()

                '载入数据表
                DataTables(s(0)).Fill("Select  * From {" & s(0) & "}")
            Next

            '删除文本文件
            FileSys.DeleteFile(schemaFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        End If



    End Function

End Module
