' Routes ribbon, quick-access and context-menu events to Syscmd command groups and keeps those
' controls in step with the current table. Ribbon and context items that share an action call the
' same Syscmd method. Popup and MouseEnter handlers relabel filter items, and show or hide them,
' from the selected column's type and the current cell just before a menu opens.
' CurrentTableChanged and AfterSelRangeChange only set the SysUpdatePrintInfo and
' SysUpdateAggregate flags in GlobalProperties.Vars. SystemIdle consumes those flags on a later
' idle pass, syncing toggles, print check boxes and the status-bar aggregate.
Option Compare Text

Public Module UserCode

#Region "Ribbon菜单事件过程"

    ''' <summary>
    ''' Context-menu Copy. The ribbon button Click_6905d3b8 issues the identical call, so a change
    ''' to copy behaviour belongs in Syscmd.Edit, not in either handler.
    ''' </summary>
    Public Sub Click_007f62f8(ByVal e As ContextCommandEventArgs)
        Syscmd.Edit.Copy()
    End Sub

    ''' <summary>
    ''' Same-hour filter from the cell context menu, with Click_daca2173 as its ribbon counterpart.
    ''' Popup_61205057 shows the Hour item only for date columns whose format is not
    ''' DateTimeFormatEnum.Date.
    ''' </summary>
    Public Sub Click_02b44901(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameHour()
    End Sub

    ''' <summary>
    ''' One of three entry points for Syscmd.Row.Lock, with Click_1052c3c1 and Click_9cc42ab1. Like
    ''' most handlers here it ignores its event argument.
    ''' </summary>
    Public Sub Click_02e8454a(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Lock()
    End Sub

    ''' <summary>
    ''' The event argument is unused, so the ribbon item only decides which Syscmd call runs.
    ''' </summary>
    Public Sub Click_03a14a29(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.NewSubtotalMode()
    End Sub

    ''' <summary>
    ''' Ribbon UnFreeze. The context commands Click_248a260e and Click_deb3cc2d and the ribbon
    ''' button Click_eba7296d make the same call.
    ''' </summary>
    Public Sub Click_03a1598f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub Click_05e6697b(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.RelationFilter()
    End Sub

    ''' <summary>
    ''' Inverts DirectFitIntoOnePage on the current table's PrintInfo rather than reading the check
    ''' box's Checked state. Box and flag stay matched only because SystemIdle_c38fdfa4 copies all
    ''' fifteen PrintInfo flags into the Print tab boxes after each current-table change. Example:
    ''' the flag is False and the box is unchecked; a click sets the flag True while the box shows
    ''' checked. With no current table nothing is stored.
    ''' </summary>
    Public Sub Click_06085c1f(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .DirectFitIntoOnePage = Not .DirectFitIntoOnePage
        End With
    End Sub

    ''' <summary>
    ''' December filter. The month handlers here pass 1 through 12, each in a ribbon form and a
    ''' context form; Click_489e90bc is the context twin of this one.
    ''' </summary>
    Public Sub Click_060f377b(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(12)
    End Sub

    Public Sub Click_0687cb8c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Import()
    End Sub

    ''' <summary>
    ''' Centre alignment. Click_09cf2225 and Click_8e902d52 pass Right and Left through the same
    ''' ChangeTextAlign call.
    ''' </summary>
    Public Sub Click_08d4bcb8(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.ChangeTextAlign(TextAlignEnum.Center)
    End Sub

    ''' <summary>
    ''' One of six state toggles: Added, UnChanged, Original, Default, ModifiedOriginal and
    ''' Modified. Their pressed look is redrawn by MouseEnter_3e615eac from the table's StateFilter,
    ''' not by these click handlers.
    ''' </summary>
    Public Sub Click_0924eb4c(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.Added)
    End Sub

    Public Sub Click_09ba76a9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.QuickMerge()
    End Sub

    Public Sub Click_09cf2225(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.ChangeTextAlign(TextAlignEnum.Right)
    End Sub

    ''' <summary>
    ''' Passes False to LessThan, while Click_5c849093 passes True. The context commands
    ''' Click_d23ca3fb and Click_fbbc4bf1 mirror the same pair.
    ''' </summary>
    Public Sub Click_0a762515(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.LessThan(False)
    End Sub

    Public Sub Click_0b3bbc3a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.SerialFill()
    End Sub

    ''' <summary>
    ''' Row deletion has three entry points: this context command, Click_3294e17a and the ribbon
    ''' button Click_1646f177.
    ''' </summary>
    Public Sub Click_0b9b951d(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Delete()
    End Sub

    Public Sub Click_0be51970(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.OuterTableManager()
    End Sub

    ''' <summary>
    ''' Second-quarter filter. The quarter handlers pass 1 to 4, each in both a ribbon form and a
    ''' context-menu form.
    ''' </summary>
    Public Sub Click_0cce390f(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByQuarter(2)
    End Sub

    ''' <summary>
    ''' NotStartsWith on the ribbon; the context command Click_bb48b6cf makes the same call.
    ''' </summary>
    Public Sub Click_0d2c7583(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotStartsWith()
    End Sub

    Public Sub Click_0d7a3dda(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByQuarter(4)
    End Sub

    ''' <summary>
    ''' Row unlock, also bound to Click_4cce7926 and Click_9e210f05.
    ''' </summary>
    Public Sub Click_0d7ae594(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.UnLock()
    End Sub

    ''' <summary>
    ''' Inverts DirectPrintFooter. Like every PrintInfo toggle here, it relies on the SystemIdle
    ''' resync for its check box to show the stored value.
    ''' </summary>
    Public Sub Click_0d8bd6b6(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .DirectPrintFooter = Not .DirectPrintFooter
        End With
    End Sub

    Public Sub Click_0db5e8e9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.QuickExport()
    End Sub

    Public Sub Click_0fa4e900(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Hide()
    End Sub

    ''' <summary>
    ''' NotLessThan(False) on the ribbon, with Click_2d8ead50 as the context form. Click_5061f6b9
    ''' and Click_bcb984c7 pass True instead.
    ''' </summary>
    Public Sub Click_0ff25694(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotLessThan(False)
    End Sub

    ''' <summary>
    ''' March filter from the context menu; the ribbon's Click_5cddffce passes the same 3.
    ''' </summary>
    Public Sub Click_103c3d9b(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(3)
    End Sub

    Public Sub Click_1052c3c1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.Lock()
    End Sub

    Public Sub Click_12789a93(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Create()
    End Sub

    Public Sub Click_12d733bb(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.Load()
    End Sub

    Public Sub Click_130330ff(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.MoveRight()
    End Sub

    Public Sub Click_13824ff8(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.InsertExpressionColumn()
    End Sub

    Public Sub Click_14b356ad(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.MoveRight()
    End Sub

    Public Sub Click_14c00c9b(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotNull()
    End Sub

    Public Sub Click_160cc328(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Delete()
    End Sub

    ''' <summary>
    ''' Opens the record grid when it is hidden and closes it when it is shown. The toggle is then
    ''' set from RecordGridVisible read back afterwards, not from the click, so the button shows the
    ''' grid's real state even if opening does not take effect. The 0 given to OpenRecordGrid is
    ''' forwarded unchanged. SystemIdle_c38fdfa4 mirrors the same property onto the ConfigBar
    ''' RecordWindow toggle on every idle pass.
    ''' </summary>
    Public Sub Click_163a3b1c(ByVal e As RibbonToggleButtonEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        If GlobalProperties.CurrentTable.RecordGridVisible Then
            GlobalProperties.CurrentTable.CloseRecordGrid()
        Else
            GlobalProperties.CurrentTable.OpenRecordGrid(0)
        End If
        e.ToggleButton.Pressed = GlobalProperties.CurrentTable.RecordGridVisible
    End Sub

    Public Sub Click_1644eb02(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(2)
    End Sub

    Public Sub Click_1646f177(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.Delete()
    End Sub

    Public Sub Click_16685f57(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameMinute()
    End Sub

    ''' <summary>
    ''' Column.Modify, also reachable from the context command Click_3fe08d48.
    ''' </summary>
    Public Sub Click_166c873a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Modify()
    End Sub

    Public Sub Click_16ae61c3(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ExportToExcel()
    End Sub

    ''' <summary>
    ''' Row.Clone has three entry points: this one, Click_37c722ef and Click_b46a90f6.
    ''' </summary>
    Public Sub Click_172c83a0(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Clone()
    End Sub

    Public Sub Click_17fbfc98(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    ''' <summary>
    ''' Only raises AfterSelRangeChange for the current table, the event that
    ''' AfterSelRangeChange_c38fdfa4 handles. That handler rechecks whether the selection is
    ''' multi-cell and all numeric and re-arms SysUpdateAggregate. SystemIdle then rebuilds the
    ''' status-bar figures, taking this control's new state into account. Ten handlers in this
    ''' module do nothing but this.
    ''' </summary>
    Public Sub PressedChanged_17fef5a4(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    ''' <summary>
    ''' Print(False, True). Click_8775aaa4 makes the identical call, and the other print buttons
    ''' vary only the two flags. Every print handler does nothing when no table is current.
    ''' </summary>
    Public Sub Click_18b4d91b(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.Print(False, True)
    End Sub

    ''' <summary>
    ''' Relabels the four comparison buttons of a ribbon menu as the pointer enters it. Date columns
    ''' get earlier/later wording and numeric columns get less/greater wording. Columns of any other
    ''' type keep the labels last written, since nothing resets them. The column comes from
    ''' tbl.Cols(tbl.ColSel), so a current table and a selected column are expected here.
    ''' Popup_ab65ec65 applies the same wording to the context-menu version.
    ''' </summary>
    Public Sub MouseEnter_18ebe738(ByVal e As RibbonMenuButtonEventArgs)
        Dim tbl As Table = GlobalProperties.CurrentTable
        Dim mb As RibbonMenu.MenuButton = e.MenuButton
        Dim cl As Col = tbl.Cols(tbl.ColSel)
        Dim btnLess As RibbonMenu.Button = DirectCast(mb.Items("Less"), RibbonMenu.Button)
        Dim btnLessOrEqual As RibbonMenu.Button = DirectCast(mb.Items("LessOrEqual"), RibbonMenu.Button)
        Dim btnMore As RibbonMenu.Button = DirectCast(mb.Items("More"), RibbonMenu.Button)
        Dim btnMoreOrEqual As RibbonMenu.Button = DirectCast(mb.Items("MoreOrEqual"), RibbonMenu.Button)
        ' For a date column, Less reads 早于... (earlier than) and LessOrEqual reads 不晚于... (not
        ' later than). The "or equal" forms are therefore written as negations of the opposite
        ' comparison.
        If cl.IsDate Then
            btnLess.Text = "早于..."
            btnMore.Text = "晚于..."
            btnLessOrEqual.Text = "不晚于..."
            btnMoreOrEqual.Text = "不早于..."
        ElseIf cl.IsNumeric Then
            btnLess.Text = "小于..."
            btnMore.Text = "大于..."
            btnLessOrEqual.Text = "不大于..."
            btnMoreOrEqual.Text = "不小于..."
        End If
    End Sub

    Public Sub Click_1a870a18(ByVal e As RibbonButtonEventArgs)
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub Click_1b2796df(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.SetSubtotalMode()
    End Sub

    ''' <summary>
    ''' AddNews receives -1 unchanged, while the AddNew handlers call without any argument.
    ''' </summary>
    Public Sub Click_1bc7bd48(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.AddNews(-1)
    End Sub

    ''' <summary>
    ''' Between filter from the context menu, with Click_7e0056da as the ribbon form. NotBetween has
    ''' the matching pair Click_4550b404 and Click_ba36ca27.
    ''' </summary>
    Public Sub Click_1c0f18be(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Between()
    End Sub

    Public Sub Click_1c1e30be(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Backup(False)
    End Sub

    ''' <summary>
    ''' Context-menu descending sort. Click_b2e25006 and the ribbon button Click_34c5a741 make the
    ''' same call.
    ''' </summary>
    Public Sub Click_1d416219(ByVal e As ContextCommandEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    Public Sub Click_1d69c72f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Width()
    End Sub

    ''' <summary>
    ''' Face of a split button that inserts a data column, the same call as Click_2a22dab5 and
    ''' Click_c0b1cb66.
    ''' </summary>
    Public Sub Click_1d764276(ByVal e As RibbonSplitButtonEventArgs)
        Syscmd.Column.InsertDataColumn()
    End Sub

    ''' <summary>
    ''' Starts a Process whose File is a mail link. Nothing is read back after Start.
    ''' </summary>
    Public Sub Click_1edaa23b(ByVal e As RibbonButtonEventArgs)
        Dim proc As New Process()
        proc.File = "mailto:support@vendor.example"
        proc.Start()
    End Sub

    Public Sub Click_1eecec45(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterBoolean(False)
    End Sub

    Public Sub Click_1f5e1869(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ModifyOuterDataSource()
    End Sub

    Public Sub Click_1fd88627(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameWeek()
    End Sub

    Public Sub Click_2035d5f8(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.Height()
    End Sub

    Public Sub Click_20ef4d63(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.MoveDown()
    End Sub

    ''' <summary>
    ''' Unequal(True) from the context menu, with Click_3e253b9e as the ribbon form. Several other
    ''' handlers pass False.
    ''' </summary>
    Public Sub Click_21008e5c(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Unequal(True)
    End Sub

    Public Sub Click_213ff819(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.SaveAs()
    End Sub

    Public Sub Click_21a7555f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ModiStructure()
    End Sub

    Public Sub Click_21b1036a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ModifyProperty()
    End Sub

    Public Sub Click_21e9e0ac(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameDay()
    End Sub

    Public Sub Click_22fd0e9e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Expression()
    End Sub

    ''' <summary>
    ''' Builds the about text from the product name, GlobalProperties.IssueName and the Windows
    ''' Forms ProductVersion. Two vbCrLf then leave a blank line before the runtime version from
    ''' System.Environment.Version. The box is titled 版本 (version) and offers only OK.
    ''' </summary>
    Public Sub Click_23f2c335(ByVal e As RibbonButtonEventArgs)
        Dim msg As String = "Evvivia" & GlobalProperties.IssueName() & ": " & System.Windows.Forms.Application.ProductVersion
        msg &= vbCrLf & vbCrLf
        msg = msg & ".NET Framework: " & System.Environment.Version.ToString()
        System.Windows.Forms.MessageBox.Show(msg, "版本", System.Windows.Forms.MessageBoxButtons.OK)
    End Sub

    Public Sub Click_241feaae(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.BuildCrossTable()
    End Sub

    Public Sub Click_248a260e(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub Click_24944df1(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Delete()
    End Sub

    Public Sub Click_262ae3a1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ToggleMergeMode()
    End Sub

    ''' <summary>
    ''' Equal(True) in context form, matched on the ribbon by Click_d9e920e7. Click_a78cad2c,
    ''' Click_bfbb28b5, Click_d8e5b317 and Click_f6fa67eb pass False.
    ''' </summary>
    Public Sub Click_262d1cf0(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Equal(True)
    End Sub

    Public Sub Click_2723caa9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterBoolean(True)
    End Sub

    ''' <summary>
    ''' Hides the selected rows; Click_807b4437 hides the unselected rows instead.
    ''' </summary>
    Public Sub Click_278ce60d(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.HideSelectedRows()
    End Sub

    Public Sub Click_290061f5(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .DirectPrintHeader = Not .DirectPrintHeader
        End With
    End Sub

    Public Sub Click_2a07370b(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Hide()
    End Sub

    Public Sub Click_2a22dab5(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.InsertDataColumn()
    End Sub

    Public Sub Click_2b0a82a4(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.RepeatFill()
    End Sub

    ''' <summary>
    ''' Acts on GlobalProperties.MainTable rather than CurrentTable, as do the other load-tree and
    ''' filter-tree buttons: Click_3999bec8, Click_7df2526b and Click_f745671e.
    ''' </summary>
    Public Sub Click_2b2885d3(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.MainTable.SetLoadTree()
    End Sub

    ''' <summary>
    ''' Removes sorting; Click_a9c0b101 is the ribbon form.
    ''' </summary>
    Public Sub Click_2c753ba2(ByVal e As ContextCommandEventArgs)
        Syscmd.Sort.UnSort()
    End Sub

    Public Sub Click_2ca975f1(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Hide()
    End Sub

    Public Sub Click_2cc60eed(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .PrintTitle = Not .PrintTitle
        End With
    End Sub

    Public Sub Click_2d036658(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Insert()
    End Sub

    Public Sub Click_2d1c8b70(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    Public Sub Click_2d83905e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.SetFileWatcher()
    End Sub

    Public Sub Click_2d8ead50(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotLessThan(False)
    End Sub

    Public Sub Click_2dab89bc(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.UnHide()
    End Sub

    Public Sub Click_2dd40536(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.MoveUp()
    End Sub

    ''' <summary>
    ''' Flips the edit permission held on GlobalProperties.DataTables. SystemIdle_c38fdfa4 shows the
    ''' inverse on the ConfigBar BrowseMode toggle, which is pressed while editing is off.
    ''' </summary>
    Public Sub Click_2f70c0db(ByVal e As RibbonToggleButtonEventArgs)
        If GlobalProperties.DataTables.AllowEdit Then
            GlobalProperties.DataTables.AllowEdit = False
        Else
            GlobalProperties.DataTables.AllowEdit = True
        End If
    End Sub

    ''' <summary>
    ''' StartsWith on the ribbon; Click_3184f18a is the context form.
    ''' </summary>
    Public Sub Click_2fec9e70(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.StartsWith()
    End Sub

    Public Sub Click_3058b53f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.MoveRight()
    End Sub

    Public Sub Click_30c49b88(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByQuarter(2)
    End Sub

    Public Sub Click_3184f18a(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.StartsWith()
    End Sub

    Public Sub Click_3294e17a(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Delete()
    End Sub

    Public Sub Click_32c03cf0(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.FunctionManager()
    End Sub

    Public Sub Click_34c5a741(ByVal e As RibbonButtonEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    ''' <summary>
    ''' Advanced filter, also on the ribbon as Click_c1742a69. Popup_61205057 puts a separator on
    ''' the AdvancedFilter item for every non-Boolean column.
    ''' </summary>
    Public Sub Click_34eeee65(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Advanced()
    End Sub

    ''' <summary>
    ''' Print(False, False), also bound to Click_4bd4b5b1.
    ''' </summary>
    Public Sub Click_35dd35b6(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.Print(False, False)
    End Sub

    Public Sub Click_367b55ba(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.MoreThan(True)
    End Sub

    Public Sub Click_36a39b38(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .ExtendMemoRow = Not .ExtendMemoRow
        End With
    End Sub

    Public Sub Click_36b4afd5(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.CodeReportManager()
    End Sub

    Public Sub Click_378f42ea(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.EditExpression()
    End Sub

    Public Sub Click_37952406(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.EditMyTimers()
    End Sub

    Public Sub Click_37c722ef(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Clone()
    End Sub

    Public Sub Click_37e4a7fb(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Contains()
    End Sub

    Public Sub Click_38043c8f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Like()
    End Sub

    Public Sub Click_38389def(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.QueryManager()
    End Sub

    Public Sub Click_398924ea(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Initialize()
    End Sub

    Public Sub Click_3999bec8(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.MainTable.OpenFilterTree()
    End Sub

    ''' <summary>
    ''' Null filter from the context menu; Click_3bfd0b1c is the ribbon form.
    ''' </summary>
    Public Sub Click_39e39332(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Null()
    End Sub

    Public Sub Click_3b19a0cc(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.MoveUp()
    End Sub

    Public Sub Click_3bfd0b1c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Null()
    End Sub

    Public Sub Click_3e253b9e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Unequal(True)
    End Sub

    ''' <summary>
    ''' Redraws the six state toggles so that at most one looks pressed: the one whose enum member
    ''' equals the current table's StateFilter. With no current table, state keeps the zero default
    ''' of StateFilterEnum, so whichever member has that value, if any, shows pressed. The menu
    ''' items must carry these six keys.
    ''' </summary>
    Public Sub MouseEnter_3e615eac(ByVal e As RibbonMenuButtonEventArgs)
        Dim mb As RibbonMenu.MenuButton = e.MenuButton
        Dim state As StateFilterEnum
        If GlobalProperties.CurrentTable IsNot Nothing Then state = GlobalProperties.CurrentTable.StateFilter
        DirectCast(mb.Items("Added"), RibbonMenu.ToggleButton).Pressed = (state = StateFilterEnum.Added)
        DirectCast(mb.Items("Modified"), RibbonMenu.ToggleButton).Pressed = (state = StateFilterEnum.Modified)
        DirectCast(mb.Items("UnChanged"), RibbonMenu.ToggleButton).Pressed = (state = StateFilterEnum.UnChanged)
        DirectCast(mb.Items("Original"), RibbonMenu.ToggleButton).Pressed = (state = StateFilterEnum.Original)
        DirectCast(mb.Items("ModifiedOriginal"), RibbonMenu.ToggleButton).Pressed = (state = StateFilterEnum.ModifiedOriginal)
        DirectCast(mb.Items("Default"), RibbonMenu.ToggleButton).Pressed = (state = StateFilterEnum.Default)
    End Sub

    Public Sub Click_3fe08d48(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Modify()
    End Sub

    Public Sub Click_3fe7b1f5(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    ''' <summary>
    ''' Clears filtering; the ribbon's Click_b73843d2 makes the same call.
    ''' </summary>
    Public Sub Click_4041d594(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.UnFilter()
    End Sub

    ''' <summary>
    ''' DirectPrint(False, False). Click_55f062ca sets the first flag and Click_f42955df sets the
    ''' second instead.
    ''' </summary>
    Public Sub Click_428130ac(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.DirectPrint(False, False)
    End Sub

    Public Sub Click_42b27571(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .WrapMemo = Not .WrapMemo
        End With
    End Sub

    Public Sub Click_43536d9e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.UnHide()
    End Sub

    Public Sub Click_441da373(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    Public Sub Click_4499943b(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.EndsWith()
    End Sub

    Public Sub Click_4550b404(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotBetween()
    End Sub

    Public Sub Click_46104611(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.EditExpression()
    End Sub

    Public Sub Click_48247568(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Redirect()
    End Sub

    Public Sub Click_489e90bc(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(12)
    End Sub

    Public Sub Click_48fdd4f7(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ImportFromXML()
    End Sub

    Public Sub Click_490f26ff(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.MergeFromText()
    End Sub

    Public Sub Click_4ac165c7(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.SetFunctionColumn()
    End Sub

    ''' <summary>
    ''' Toggles sort and filter through Syscmd. SystemIdle_c38fdfa4 sets the SortAndFilter Toggle
    ''' button from whether a filter or sort is present and applied, not from this click.
    ''' </summary>
    Public Sub Click_4ad2bae9(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Table.ToggleSortAndFilter()
    End Sub

    Public Sub Click_4bd4b5b1(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.Print(False, False)
    End Sub

    Public Sub Click_4cce7926(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.UnLock()
    End Sub

    Public Sub Click_4daaaef4(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.MoveDown()
    End Sub

    ''' <summary>
    ''' Calls BuildChart directly on CurrentTable rather than through Syscmd.
    ''' </summary>
    Public Sub Click_4dc2b375(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.CurrentTable.BuildChart()
    End Sub

    ''' <summary>
    ''' HideSameValues in context form, with Click_c771b89a as the ribbon form. ShowSameValues has
    ''' the matching pair Click_b65f9406 and Click_f0b962bf.
    ''' </summary>
    Public Sub Click_4ec8fcd3(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.HideSameValues()
    End Sub

    Public Sub Click_4ed28776(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotLike()
    End Sub

    Public Sub Click_4f899866(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.Print(True, False)
    End Sub

    Public Sub Click_4f8a7f47(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.UnChanged)
    End Sub

    Public Sub Click_5053ac24(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.MoveLeft()
    End Sub

    Public Sub Click_5061f6b9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotLessThan(True)
    End Sub

    Public Sub Click_50703971(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.UnLock()
    End Sub

    Public Sub Click_54a0bddc(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Delete()
    End Sub

    Public Sub Click_55f062ca(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.DirectPrint(True, False)
    End Sub

    Public Sub Click_5650b5b8(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ExcelReportManager()
    End Sub

    ''' <summary>
    ''' ToggleSubtotalMode, also bound to Click_8cc509b0. Click_1b2796df and Click_03a14a29 call
    ''' SetSubtotalMode and NewSubtotalMode instead.
    ''' </summary>
    Public Sub Click_5850836f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ToggleSubtotalMode()
    End Sub

    ''' <summary>
    ''' ToggleMergeMode, also bound to Click_262ae3a1.
    ''' </summary>
    Public Sub Click_5977ee00(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ToggleMergeMode()
    End Sub

    Public Sub Click_59a8c64c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ModifyUserCellStyle()
    End Sub

    ''' <summary>
    ''' Face of a split button. AddNew is also bound to Click_6bcbd410, Click_9cf6e8a6,
    ''' Click_a8b153d9 and Click_c6ed9ac5.
    ''' </summary>
    Public Sub Click_59b4e461(ByVal e As RibbonSplitButtonEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    ''' <summary>
    ''' Shows the current table's tree, and Click_79f9c712 hides it. Both return early when no table
    ''' is current.
    ''' </summary>
    Public Sub Click_5c0a28ee(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        GlobalProperties.CurrentTable.TreeVisible = True
    End Sub

    Public Sub Click_5c31658c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    Public Sub Click_5c338ac1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(11)
    End Sub

    Public Sub Click_5c3e5037(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Contains()
    End Sub

    Public Sub Click_5c849093(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.LessThan(True)
    End Sub

    Public Sub Click_5cddffce(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(3)
    End Sub

    Public Sub Click_5d7bbfee(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.PrintSetting()
    End Sub

    ''' <summary>
    ''' Dialog launcher of a ribbon group. It runs the same look-and-feel command as Click_e6d34fa9.
    ''' </summary>
    Public Sub DialogLauncherClick_5dde0d45(ByVal e As RibbonGroupEventArgs)
        Syscmd.Table.ModifyLookAndFeel()
    End Sub

    Public Sub Click_5e816aa5(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ExportToXML()
    End Sub

    Public Sub Click_5f05bc5f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByQuarter(1)
    End Sub

    Public Sub Click_5fa2cbf4(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.AddDataColumn()
    End Sub

    Public Sub Click_5fb04e21(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Compact(True)
    End Sub

    Public Sub Click_60f3f085(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.QuickImport()
    End Sub

    Public Sub Click_61110a89(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .PrintFooter = Not .PrintFooter
        End With
    End Sub

    ''' <summary>
    ''' Shapes the cell context filter submenu from the selected column's type and the current row's
    ''' value before it opens. It exits when no column is selected (ColSel below 0). Position picks
    ''' between two layouts: a reduced menu when there is no current row, and the full value-aware
    ''' menu otherwise. Items that a branch does not touch keep whatever an earlier popup set. A
    ''' branch must therefore set every item it depends on.
    ''' </summary>
    Public Sub Popup_61205057(ByVal e As ContextCommandMenuEventArgs)
        Dim tbl As Table = GlobalProperties.CurrentTable
        If tbl.ColSel < 0 Then Exit Sub
        Dim menu As RibbonMenu.ContextCommandMenu = e.CommandMenu
        Dim cl As Col = tbl.Cols(tbl.ColSel)
        Dim cmdLess As RibbonMenu.ContextCommand = DirectCast(menu.Items("Less"), RibbonMenu.ContextCommand)
        Dim cmdLessOrEqual As RibbonMenu.ContextCommand = DirectCast(menu.Items("LessOrEqual"), RibbonMenu.ContextCommand)
        Dim cmdMore As RibbonMenu.ContextCommand = DirectCast(menu.Items("More"), RibbonMenu.ContextCommand)
        Dim cmdMoreOrEqual As RibbonMenu.ContextCommand = DirectCast(menu.Items("MoreOrEqual"), RibbonMenu.ContextCommand)
        Dim cmdEqual As RibbonMenu.ContextCommand = DirectCast(menu.Items("Equal"), RibbonMenu.ContextCommand)
        Dim cmdNotEqual As RibbonMenu.ContextCommand = DirectCast(menu.Items("NotEqual"), RibbonMenu.ContextCommand)
        Dim cmdFilterTrue As RibbonMenu.ContextCommand = DirectCast(menu.Items("FilterTrue"), RibbonMenu.ContextCommand)
        Dim cmdFilterFalse As RibbonMenu.ContextCommand = DirectCast(menu.Items("FilterFalse"), RibbonMenu.ContextCommand)
        Dim mnuSamePeriod As RibbonMenu.ContextCommandMenu = DirectCast(menu.Items("SamePeriod"), RibbonMenu.ContextCommandMenu)
        Dim mnuPeriod As RibbonMenu.ContextCommandMenu = DirectCast(menu.Items("Period"), RibbonMenu.ContextCommandMenu)
        Dim mnuStringFilter As RibbonMenu.ContextCommandMenu = DirectCast(menu.Items("StringFilter"), RibbonMenu.ContextCommandMenu)
        Dim mnuValueFilter As RibbonMenu.ContextCommandMenu = DirectCast(menu.Items("ValueFilter"), RibbonMenu.ContextCommandMenu)
        Dim mnuStatusFilter As RibbonMenu.ContextCommandMenu = DirectCast(menu.Items("StatusFilter"), RibbonMenu.ContextCommandMenu)
        Dim mnuSameValues As RibbonMenu.ContextCommandMenu = DirectCast(menu.Items("SameValues"), RibbonMenu.ContextCommandMenu)
        Dim cmdAdvancedFilter As RibbonMenu.ContextCommand = DirectCast(menu.Items("AdvancedFilter"), RibbonMenu.ContextCommand)
        Dim cmdNull As RibbonMenu.ContextCommand = DirectCast(menu.Items("Null"), RibbonMenu.ContextCommand)
        Dim cmdNotNull As RibbonMenu.ContextCommand = DirectCast(menu.Items("NotNull"), RibbonMenu.ContextCommand)
        ' A Boolean column puts the separator on the status filter submenu, and any other type
        ' puts it on AdvancedFilter. Exactly one of the two gets it.
        mnuStatusFilter.Delimiter = cl.IsBoolean
        cmdAdvancedFilter.Delimiter = Not cl.IsBoolean
        ' The value filter submenu is titled 日期筛选 (date filter) for dates and 数值筛选 (number filter)
        ' for numbers. Other types keep the last title; when a row is current they also hide this
        ' submenu.
        If cl.IsDate Then
            mnuValueFilter.Text = "日期筛选"
        ElseIf cl.IsNumeric Then
            mnuValueFilter.Text = "数值筛选"
        End If
        ' With no current row, every comparison against a cell value is hidden, and so is the
        ' same-period submenu. Date columns still get the Period submenu, which is shown here
        ' without reading any cell.
        If tbl.Position < 0 Then
            cmdLess.Visible = False
            cmdLessOrEqual.Visible = False
            cmdMore.Visible = False
            cmdMoreOrEqual.Visible = False
            cmdEqual.Visible = False
            cmdNotEqual.Visible = False
            mnuSamePeriod.Visible = False
            mnuPeriod.Visible = cl.IsDate
        Else
            ' Period shows only when the date column uses DateTimeFormatEnum.Date, while
            ' SamePeriod shows for every date column. SamePeriod takes the separator whenever
            ' Period is hidden. Example: a date-and-time column gets SamePeriod with a delimiter
            ' and no Period.
            mnuPeriod.Visible = cl.IsDate AndAlso cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date
            mnuSamePeriod.Visible = cl.IsDate
            mnuSamePeriod.Delimiter = Not mnuPeriod.Visible
            mnuStringFilter.Visible = cl.IsString
            mnuValueFilter.Visible = cl.IsDate OrElse cl.IsNumeric
            mnuValueFilter.Delimiter = cl.IsNumeric
            ' Date-only columns offer Year, Quarter, Month, Week and Day. Any other date format
            ' offers Hour and Minute instead, so the five and the two never appear together.
            If cl.IsDate Then
                mnuSamePeriod.Items("Year").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mnuSamePeriod.Items("Quarter").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mnuSamePeriod.Items("Month").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mnuSamePeriod.Items("Week").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mnuSamePeriod.Items("Day").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mnuSamePeriod.Items("Hour").Visible = Not (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mnuSamePeriod.Items("Minute").Visible = Not (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
            End If
            ' Boolean columns swap every value comparison, Null, NotNull and the same-values
            ' submenu for FilterTrue and FilterFalse. Other columns get Equal, NotEqual, Null and
            ' NotNull. They also get the ordering comparisons, but only when the current cell is
            ' non-null and the column is not a string.
            If cl.IsBoolean Then
                cmdFilterTrue.Visible = True
                cmdFilterFalse.Visible = True
                cmdEqual.Visible = False
                cmdNotEqual.Visible = False
                cmdLess.Visible = False
                cmdMore.Visible = False
                cmdLessOrEqual.Visible = False
                cmdMoreOrEqual.Visible = False
                mnuSameValues.Visible = False
                cmdNull.Visible = False
                cmdNotNull.Visible = False
            Else
                cmdFilterTrue.Visible = False
                cmdFilterFalse.Visible = False
                cmdEqual.Visible = True
                cmdNotEqual.Visible = True
                cmdNull.Visible = True
                cmdNotNull.Visible = True
                If tbl.Current.IsNull(tbl.ColSel) OrElse cl.IsString Then
                    cmdLess.Visible = False
                    cmdMore.Visible = False
                    cmdLessOrEqual.Visible = False
                    cmdMoreOrEqual.Visible = False
                Else
                    cmdLess.Visible = True
                    cmdMore.Visible = True
                    cmdLessOrEqual.Visible = True
                    cmdMoreOrEqual.Visible = True
                End If
            End If
            ' A second pass on the current cell. A null cell hides Equal and NotEqual, which the
            ' block above may just have shown, hides SamePeriod and forces the value-filter
            ' separator. Otherwise the labels embed tbl.Text. Example: a numeric cell showing 25
            ' gives 等于 25, 小于 25 and 不大于 25. A string cell showing abc gives 等于 "abc", with
            ' quotes. A non-null Boolean cell matches no branch and leaves the labels as they
            ' were.
            If tbl.Current.IsNull(tbl.ColSel) Then
                cmdEqual.Visible = False
                cmdNotEqual.Visible = False
                mnuSamePeriod.Visible = False
                mnuValueFilter.Delimiter = True
            ElseIf cl.IsString Then
                cmdEqual.Text = "等于 """ & tbl.Text & """"
                cmdNotEqual.Text = "不等于 """ & tbl.Text & """"
            ElseIf cl.IsNumeric Then
                cmdEqual.Text = "等于 " & tbl.Text
                cmdNotEqual.Text = "不等于 " & tbl.Text
                cmdLess.Text = "小于 " & tbl.Text
                cmdLessOrEqual.Text = "不大于 " & tbl.Text
                cmdMore.Text = "大于 " & tbl.Text
                cmdMoreOrEqual.Text = "不小于 " & tbl.Text
            ElseIf cl.IsDate Then
                cmdEqual.Text = "等于 " & tbl.Text
                cmdNotEqual.Text = "不等于 " & tbl.Text
                cmdLess.Text = "早于 " & tbl.Text
                cmdMore.Text = "晚于 " & tbl.Text
                cmdLessOrEqual.Text = "不晚于 " & tbl.Text
                cmdMoreOrEqual.Text = "不早于 " & tbl.Text
            End If
        End If
    End Sub

    Public Sub Click_616e1c36(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.SaveTableView()
    End Sub

    Public Sub Click_62e3c64c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.EditTree()
    End Sub

    Public Sub Click_635649b5(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Cut()
    End Sub

    Public Sub Click_63f63ffb(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.Print(True, False)
    End Sub

    Public Sub CheckedChanged_656c8a51(ByVal e As RibbonCheckBoxEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_65e15666(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.MoveUp()
    End Sub

    ''' <summary>
    ''' On the cell context menu, DockSetting appears only for a table that is a parent or a child.
    ''' Filter is enabled only when the table has a current row.
    ''' </summary>
    Public Sub Popup_673204ad(ByVal e As ContextMenuEventArgs)
        e.ContextMenu.Items("DockSetting").Visible = GlobalProperties.CurrentTable.IsChild OrElse GlobalProperties.CurrentTable.IsParent
        e.ContextMenu.Items("Filter").Enabled = GlobalProperties.CurrentTable.Current IsNot Nothing
    End Sub

    ''' <summary>
    ''' Fires the Save button in the application menu's left items through PerformClick, so whatever
    ''' is bound to that button runs. Click_9fbb8f1b calls Syscmd.Project.Save directly instead.
    ''' </summary>
    Public Sub Click_679eb161(ByVal e As RibbonButtonEventArgs)
        DirectCast(GlobalProperties.ApplicationMenu.LeftItems("Save"), RibbonMenu.Button).PerformClick()
    End Sub

    Public Sub Click_6905d3b8(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Copy()
    End Sub

    Public Sub Click_696df076(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.ClearZero()
    End Sub

    ''' <summary>
    ''' LockStatusFilter(False), with Click_b91b9ec9 as its context form. Click_a6509388 and
    ''' Click_7287d74a pass True.
    ''' </summary>
    Public Sub Click_69885f3d(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.LockStatusFilter(False)
    End Sub

    Public Sub CheckedChanged_6aa1acbb(ByVal e As RibbonCheckBoxEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_6b0b40c5(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .FitIntoPage = Not .FitIntoPage
        End With
    End Sub

    Public Sub Click_6bcbd410(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub Click_6c308f66(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ViewStructure()
    End Sub

    Public Sub Click_6c35db4a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub Click_6d37d75f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.OpenCaseStudy()
    End Sub

    Public Sub CheckedChanged_6e2eb7d3(ByVal e As RibbonCheckBoxEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    ''' <summary>
    ''' Face of a split button for Row.Refresh, which Click_b7406c67 and Click_e39502de also call.
    ''' </summary>
    Public Sub Click_6ea44acb(ByVal e As RibbonSplitButtonEventArgs)
        Syscmd.Row.Refresh()
    End Sub

    Public Sub Click_6f3c63df(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.PrintSetting()
    End Sub

    Public Sub Click_70ea5108(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Width()
    End Sub

    Public Sub Click_721e2791(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.ModifyProperty()
    End Sub

    Public Sub Click_7287d74a(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.LockStatusFilter(True)
    End Sub

    Public Sub Click_72d15b90(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(9)
    End Sub

    ''' <summary>
    ''' RebuildGroupTable, also on Click_e2237d8c. Cross tables have the same pair in Click_bc9ce3c6
    ''' and Click_c3bd0d89.
    ''' </summary>
    Public Sub Click_72e8050e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.RebuildGroupTable()
    End Sub

    Public Sub Click_73ebe9e6(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameMonth()
    End Sub

    Public Sub Click_74fc7399(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.Original)
    End Sub

    ''' <summary>
    ''' Flips AllowEdit on the DataCol behind the selected grid column. Nothing happens without a
    ''' current table and a ColSel of 0 or more.
    ''' </summary>
    Public Sub Click_7515dcfe(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing AndAlso GlobalProperties.CurrentTable.ColSel >= 0 Then
            Dim dc As DataCol = GlobalProperties.CurrentTable.Cols(GlobalProperties.CurrentTable.ColSel).DataCol
            dc.AllowEdit = Not dc.AllowEdit
        End If
    End Sub

    Public Sub Click_755fec77(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameYear()
    End Sub

    Public Sub Click_7601c179(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.TableViewManager()
    End Sub

    ''' <summary>
    ''' Face of a split button, the same AddDataColumn call as Click_5fa2cbf4 and Click_938ee192.
    ''' </summary>
    Public Sub Click_769a0293(ByVal e As RibbonSplitButtonEventArgs)
        Syscmd.Column.AddDataColumn()
    End Sub

    Public Sub Click_7806de05(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub Click_79f9c712(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        GlobalProperties.CurrentTable.TreeVisible = False
    End Sub

    Public Sub Click_7a944156(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Values()
    End Sub

    Public Sub Click_7d4538a5(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(6)
    End Sub

    Public Sub Click_7dabadc4(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.UnHide()
    End Sub

    ''' <summary>
    ''' Flips MyTimers.Pause. SystemIdle_c38fdfa4 mirrors the flag onto the Pause toggle in the
    ''' Project tab's Timers group.
    ''' </summary>
    Public Sub Click_7de5fa9a(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.MyTimers.Pause = Not GlobalProperties.MyTimers.Pause
    End Sub

    Public Sub Click_7df2526b(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.MainTable.OpenLoadTree()
    End Sub

    Public Sub Click_7e0056da(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Between()
    End Sub

    Public Sub Click_807b4437(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.HideUnSelectedRows()
    End Sub

    Public Sub Click_80d99f33(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ToAccess()
    End Sub

    Public Sub Click_824d9e11(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.MoveLeft()
    End Sub

    Public Sub Click_84beba3d(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ChangeFont()
    End Sub

    ''' <summary>
    ''' Starts a Process on a contact web page, in the same way as the other link handlers.
    ''' </summary>
    Public Sub Click_86930aae(ByVal e As RibbonButtonEventArgs)
        Dim proc As New Process()
        proc.File = "http://www.vendor.example/contact.html"
        proc.Start()
    End Sub

    Public Sub Click_86a34d80(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Paste()
    End Sub

    Public Sub Click_8775aaa4(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.Print(False, True)
    End Sub

    Public Sub Click_882479fc(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.AddTemporaryTable()
    End Sub

    Public Sub Click_8b64d91e(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.MoveRight()
    End Sub

    Public Sub Click_8bdcd945(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotMoreThan(False)
    End Sub

    Public Sub Click_8bfa5658(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.FormDesigner()
    End Sub

    Public Sub Click_8c7bb280(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.Default)
    End Sub

    Public Sub Click_8cc509b0(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ToggleSubtotalMode()
    End Sub

    Public Sub CheckedChanged_8e6fb76b(ByVal e As RibbonCheckBoxEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_8e902d52(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.ChangeTextAlign(TextAlignEnum.Left)
    End Sub

    Public Sub Click_8fc821ac(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .PrintFixedCols = Not .PrintFixedCols
        End With
    End Sub

    Public Sub Click_907978d2(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ReSubtotal()
    End Sub

    ''' <summary>
    ''' SwitchUser, also bound to Click_f6352950.
    ''' </summary>
    Public Sub Click_90d3ec78(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.SwitchUser()
    End Sub

    Public Sub Click_91c95ede(ByVal e As ContextCommandEventArgs)
        Syscmd.Edit.Paste()
    End Sub

    Public Sub Click_923aab19(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotEndsWith()
    End Sub

    Public Sub Click_938ee192(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.AddDataColumn()
    End Sub

    Public Sub Click_96878e66(ByVal e As ContextCommandEventArgs)
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub Click_96f1bd6c(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByQuarter(1)
    End Sub

    Public Sub Click_96f9a0a0(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.EndsWith()
    End Sub

    Public Sub Click_98655da1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.CommandWindow()
    End Sub

    Public Sub Click_99b712d4(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ExcelVBCode()
    End Sub

    Public Sub Click_9a518400(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ModifyDataRelation()
    End Sub

    Public Sub Click_9ae7e983(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .DirectFitIntoPage = Not .DirectFitIntoPage
        End With
    End Sub

    Public Sub Click_9c93174f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Refrence()
    End Sub

    ''' <summary>
    ''' Clicking the split button's face replays its AddDataTable item through PerformClick, so both
    ''' paths run that item's handler.
    ''' </summary>
    Public Sub Click_9cb30ce5(ByVal e As RibbonSplitButtonEventArgs)
        DirectCast(e.SplitButton.Items("AddDataTable"), RibbonMenu.Button).PerformClick()
    End Sub

    Public Sub Click_9cc42ab1(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Lock()
    End Sub

    Public Sub Click_9cc92776(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.ModifyProperty()
    End Sub

    Public Sub Click_9cf6e8a6(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub Click_9e210f05(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.UnLock()
    End Sub

    Public Sub Click_9f0b9861(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(5)
    End Sub

    Public Sub Click_9fbb8f1b(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Save()
    End Sub

    Public Sub Click_a0198a08(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(8)
    End Sub

    Public Sub Click_a0bb77c3(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Lock()
    End Sub

    Public Sub Click_a1d8dac1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.Merge()
    End Sub

    Public Sub Click_a209d451(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByQuarter(4)
    End Sub

    Public Sub Click_a2270303(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(11)
    End Sub

    ''' <summary>
    ''' Opens the help window; Click_de0e66e4 does the same.
    ''' </summary>
    Public Sub Click_a3606bcc(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.ShowHelpWindow()
    End Sub

    Public Sub Click_a3f8f39a(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(8)
    End Sub

    Public Sub Click_a456be11(ByVal e As ContextCommandEventArgs)
        Syscmd.Table.DockSetting()
    End Sub

    Public Sub Click_a5820354(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.PublishProject()
    End Sub

    Public Sub Click_a6317e19(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.BuildGroupTable()
    End Sub

    Public Sub Click_a6509388(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.LockStatusFilter(True)
    End Sub

    Public Sub Click_a6c2ea43(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.UnHide()
    End Sub

    Public Sub Click_a71fe070(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(9)
    End Sub

    Public Sub Click_a78cad2c(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Click_a7a20ebc(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(10)
    End Sub

    Public Sub Click_a7e6f94d(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.ModifiedOriginal)
    End Sub

    Public Sub Click_a833fe00(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.MoreThan(False)
    End Sub

    Public Sub Click_a8481d9d(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(10)
    End Sub

    Public Sub Click_a8b153d9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub Click_a9c0b101(ByVal e As RibbonButtonEventArgs)
        Syscmd.Sort.UnSort()
    End Sub

    Public Sub Click_aa5a09a1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Load()
    End Sub

    Public Sub Click_aa6750b3(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.MoreThan(True)
    End Sub

    Public Sub Click_aaf87e31(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotMoreThan(True)
    End Sub

    ''' <summary>
    ''' Context-menu counterpart of MouseEnter_18ebe738. When the menu pops up, it rewrites Less,
    ''' LessOrEqual, More and MoreOrEqual with date or numeric wording. Labels for other column
    ''' types are left unchanged.
    ''' </summary>
    Public Sub Popup_ab65ec65(ByVal e As ContextCommandMenuEventArgs)
        Dim tbl As Table = GlobalProperties.CurrentTable
        Dim menu As RibbonMenu.ContextCommandMenu = e.CommandMenu
        Dim cl As Col = tbl.Cols(tbl.ColSel)
        Dim cmdLess As RibbonMenu.ContextCommand = DirectCast(menu.Items("Less"), RibbonMenu.ContextCommand)
        Dim cmdLessOrEqual As RibbonMenu.ContextCommand = DirectCast(menu.Items("LessOrEqual"), RibbonMenu.ContextCommand)
        Dim cmdMore As RibbonMenu.ContextCommand = DirectCast(menu.Items("More"), RibbonMenu.ContextCommand)
        Dim cmdMoreOrEqual As RibbonMenu.ContextCommand = DirectCast(menu.Items("MoreOrEqual"), RibbonMenu.ContextCommand)
        If cl.IsDate Then
            cmdLess.Text = "早于..."
            cmdMore.Text = "晚于..."
            cmdLessOrEqual.Text = "不晚于..."
            cmdMoreOrEqual.Text = "不早于..."
        ElseIf cl.IsNumeric Then
            cmdLess.Text = "小于..."
            cmdMore.Text = "大于..."
            cmdLessOrEqual.Text = "不大于..."
            cmdMoreOrEqual.Text = "不小于..."
        End If
    End Sub

    Public Sub Click_ae552791(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotContains()
    End Sub

    Public Sub Click_af3375cd(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.NewGroupTable()
    End Sub

    Public Sub Click_af4338d5(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .AdjustFontSize = Not .AdjustFontSize
        End With
    End Sub

    Public Sub Click_afd69a8e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.MoreThan(False)
    End Sub

    ''' <summary>
    ''' ExportToExcel, the same call as Click_16ae61c3.
    ''' </summary>
    Public Sub Click_b099c3e2(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ExportToExcel()
    End Sub

    ''' <summary>
    ''' Asks the selected column's DataCol to raise its DataColChanged notification, as
    ''' Click_d711e015 also does. A current table and a selected column are required.
    ''' </summary>
    Public Sub Click_b2337d03(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing AndAlso GlobalProperties.CurrentTable.ColSel >= 0 Then
            Dim dc As DataCol = GlobalProperties.CurrentTable.Cols(GlobalProperties.CurrentTable.ColSel).DataCol
            dc.RaiseDataColChanged()
        End If
    End Sub

    Public Sub Click_b2980f57(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(7)
    End Sub

    Public Sub Click_b2e25006(ByVal e As ContextCommandEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    Public Sub CheckedChanged_b404e749(ByVal e As RibbonCheckBoxEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_b46a90f6(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.Clone()
    End Sub

    Public Sub Click_b4a51983(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotContains()
    End Sub

    ''' <summary>
    ''' Ribbon version of Popup_61205057, run when the pointer enters the filter menu button. With
    ''' no current row it also hides FilterTrue, FilterFalse and the Separator item. With a row,
    ''' Separator shows for date, string or numeric columns. It sets no Delimiter flags, and it has
    ''' no same-values item to hide. A current table and a selected column are expected.
    ''' </summary>
    Public Sub MouseEnter_b57b73b7(ByVal e As RibbonMenuButtonEventArgs)
        Dim tbl As Table = GlobalProperties.CurrentTable
        Dim mb As RibbonMenu.MenuButton = e.MenuButton
        Dim cl As Col = tbl.Cols(tbl.ColSel)
        Dim btnLess As RibbonMenu.Button = DirectCast(mb.Items("Less"), RibbonMenu.Button)
        Dim btnLessOrEqual As RibbonMenu.Button = DirectCast(mb.Items("LessOrEqual"), RibbonMenu.Button)
        Dim btnMore As RibbonMenu.Button = DirectCast(mb.Items("More"), RibbonMenu.Button)
        Dim btnMoreOrEqual As RibbonMenu.Button = DirectCast(mb.Items("MoreOrEqual"), RibbonMenu.Button)
        Dim btnEqual As RibbonMenu.Button = DirectCast(mb.Items("Equal"), RibbonMenu.Button)
        Dim btnNotEqual As RibbonMenu.Button = DirectCast(mb.Items("NotEqual"), RibbonMenu.Button)
        Dim mbSamePeriod As RibbonMenu.MenuButton = DirectCast(mb.Items("SamePeriod"), RibbonMenu.MenuButton)
        Dim mbPeriod As RibbonMenu.MenuButton = DirectCast(mb.Items("Period"), RibbonMenu.MenuButton)
        Dim sep As RibbonMenu.Separator = DirectCast(mb.Items("Separator"), RibbonMenu.Separator)
        Dim mbStringFilter As RibbonMenu.MenuButton = DirectCast(mb.Items("StringFilter"), RibbonMenu.MenuButton)
        Dim mbValueFilter As RibbonMenu.MenuButton = DirectCast(mb.Items("ValueFilter"), RibbonMenu.MenuButton)
        Dim btnFilterTrue As RibbonMenu.Button = DirectCast(mb.Items("FilterTrue"), RibbonMenu.Button)
        Dim btnFilterFalse As RibbonMenu.Button = DirectCast(mb.Items("FilterFalse"), RibbonMenu.Button)
        Dim btnNull As RibbonMenu.Button = DirectCast(mb.Items("Null"), RibbonMenu.Button)
        Dim btnNotNull As RibbonMenu.Button = DirectCast(mb.Items("NotNull"), RibbonMenu.Button)
        If cl.IsDate Then
            mbValueFilter.Text = "日期筛选"
        ElseIf cl.IsNumeric Then
            mbValueFilter.Text = "数值筛选"
        End If
        ' With no current row, everything that compares against a cell value is hidden, and Period
        ' stays for date columns. The string and value submenus, Null and NotNull keep their last
        ' state.
        If tbl.Position < 0 Then
            btnFilterTrue.Visible = False
            btnFilterFalse.Visible = False
            btnLess.Visible = False
            btnLessOrEqual.Visible = False
            btnMore.Visible = False
            btnMoreOrEqual.Visible = False
            btnEqual.Visible = False
            btnNotEqual.Visible = False
            mbSamePeriod.Visible = False
            sep.Visible = False
            mbPeriod.Visible = cl.IsDate
        Else
            mbPeriod.Visible = cl.IsDate AndAlso cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date
            mbSamePeriod.Visible = cl.IsDate
            ' Or does not short-circuit, but every operand is a plain Boolean read, so the result
            ' equals what OrElse would give.
            sep.Visible = cl.IsDate Or cl.IsString Or cl.IsNumeric
            mbStringFilter.Visible = cl.IsString
            mbValueFilter.Visible = cl.IsDate Or cl.IsNumeric
            If cl.IsDate Then
                mbSamePeriod.Items("Year").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mbSamePeriod.Items("Quarter").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mbSamePeriod.Items("Month").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mbSamePeriod.Items("Week").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mbSamePeriod.Items("Day").Visible = (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mbSamePeriod.Items("Hour").Visible = Not (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
                mbSamePeriod.Items("Minute").Visible = Not (cl.DataCol.DateTimeFormat = DateTimeFormatEnum.Date)
            End If
            ' For Boolean columns, FilterTrue and FilterFalse are the only value items shown. For
            ' other columns, the ordering buttons also require a non-null, non-string current
            ' cell.
            If cl.IsBoolean Then
                btnFilterTrue.Visible = True
                btnFilterFalse.Visible = True
                btnEqual.Visible = False
                btnNotEqual.Visible = False
                btnLess.Visible = False
                btnMore.Visible = False
                btnLessOrEqual.Visible = False
                btnMoreOrEqual.Visible = False
                btnNull.Visible = False
                btnNotNull.Visible = False
            Else
                btnFilterTrue.Visible = False
                btnFilterFalse.Visible = False
                btnEqual.Visible = True
                btnNotEqual.Visible = True
                btnNull.Visible = True
                btnNotNull.Visible = True
                If tbl.Current.IsNull(tbl.ColSel) OrElse cl.IsString Then
                    btnLess.Visible = False
                    btnMore.Visible = False
                    btnLessOrEqual.Visible = False
                    btnMoreOrEqual.Visible = False
                Else
                    btnLess.Visible = True
                    btnMore.Visible = True
                    btnLessOrEqual.Visible = True
                    btnMoreOrEqual.Visible = True
                End If
            End If
            ' A null cell hides Equal and NotEqual, and also SamePeriod, looked up again by the
            ' key mbSamePeriod came from. Otherwise the labels carry tbl.Text, quoted for strings.
            ' Date cells get 早于, 晚于, 不晚于 and 不早于 before the text.
            If tbl.Current.IsNull(tbl.ColSel) Then
                btnEqual.Visible = False
                btnNotEqual.Visible = False
                mb.Items("SamePeriod").Visible = False
            ElseIf cl.IsString Then
                btnEqual.Text = "等于 """ & tbl.Text & """"
                btnNotEqual.Text = "不等于 """ & tbl.Text & """"
            ElseIf cl.IsNumeric Then
                btnEqual.Text = "等于 " & tbl.Text
                btnNotEqual.Text = "不等于 " & tbl.Text
                btnLess.Text = "小于 " & tbl.Text
                btnLessOrEqual.Text = "不大于 " & tbl.Text
                btnMore.Text = "大于 " & tbl.Text
                btnMoreOrEqual.Text = "不小于 " & tbl.Text
            ElseIf cl.IsDate Then
                btnEqual.Text = "等于 " & tbl.Text
                btnNotEqual.Text = "不等于 " & tbl.Text
                btnLess.Text = "早于 " & tbl.Text
                btnMore.Text = "晚于 " & tbl.Text
                btnLessOrEqual.Text = "不晚于 " & tbl.Text
                btnMoreOrEqual.Text = "不早于 " & tbl.Text
            End If
        End If
    End Sub

    Public Sub Click_b65f9406(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.ShowSameValues()
    End Sub

    Public Sub Click_b727caeb(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Insert()
    End Sub

    Public Sub Click_b73843d2(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub Click_b7406c67(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Refresh()
    End Sub

    Public Sub Click_b783df64(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(1)
    End Sub

    Public Sub Click_b7d96806(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Find()
    End Sub

    Public Sub Click_b812f507(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.NewCrossTable()
    End Sub

    Public Sub Click_b84fd20d(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.MoveDown()
    End Sub

    Public Sub Click_b8d91813(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(7)
    End Sub

    Public Sub Click_b91b9ec9(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.LockStatusFilter(False)
    End Sub

    Public Sub Click_b9340aa5(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.AddExpressionColumn()
    End Sub

    Public Sub Click_b981b12d(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.MergeFromXML()
    End Sub

    Public Sub Click_ba122b13(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotMoreThan(True)
    End Sub

    Public Sub Click_ba36ca27(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotBetween()
    End Sub

    Public Sub Click_ba453f02(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Variable()
    End Sub

    Public Sub Click_bb48b6cf(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotStartsWith()
    End Sub

    Public Sub Click_bb85044b(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.Delete()
    End Sub

    Public Sub Click_bc7265cf(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ModiProjectInfo()
    End Sub

    Public Sub Click_bc9ce3c6(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.RebuildCrossTable()
    End Sub

    Public Sub Click_bcae26b5(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ModifyProperty()
    End Sub

    Public Sub Click_bcb984c7(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotLessThan(True)
    End Sub

    Public Sub Click_bcd3c984(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameMinute()
    End Sub

    Public Sub Click_bfbb28b5(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Click_bfea35e2(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Open()
    End Sub

    Public Sub Click_c0b1cb66(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.InsertDataColumn()
    End Sub

    Public Sub Click_c15f061c(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotLike()
    End Sub

    Public Sub Click_c1742a69(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Advanced()
    End Sub

    Public Sub Click_c1be3c97(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ExportToText()
    End Sub

    Public Sub Click_c1ff57d1(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotNull()
    End Sub

    Public Sub Click_c29fb6de(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.MoveLeft()
    End Sub

    Public Sub Click_c2c9073b(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub Click_c365fcce(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.MoveLeft()
    End Sub

    Public Sub Click_c3bd0d89(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.RebuildCrossTable()
    End Sub

    Public Sub Click_c619b924(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Redo()
    End Sub

    Public Sub PressedChanged_c6bda8e2(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_c6ed9ac5(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.AddNew()
    End Sub

    Public Sub Click_c771b89a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.HideSameValues()
    End Sub

    Public Sub Click_c8be6962(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Users()
    End Sub

    Public Sub Click_c9964d5b(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.InsertExpressionColumn()
    End Sub

    Public Sub Click_ca5d601e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.Insert()
    End Sub

    Public Sub Click_ca8a3e31(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .OnlySelectedRows = Not .OnlySelectedRows
        End With
    End Sub

    Public Sub Click_caf3f0bc(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .DirectExtendLastCol = Not .DirectExtendLastCol
        End With
    End Sub

    Public Sub PressedChanged_cb9aad26(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    ''' <summary>
    ''' Writes ListMode only when the toggle disagrees with the table, and sets NeedSaveSetting
    ''' first. SystemIdle_c38fdfa4 pushes ListMode into this same toggle. If that raises
    ''' PressedChanged, Pressed already equals ListMode and the guard makes it a no-op, so the idle
    ''' sync never marks the table for saving.
    ''' </summary>
    Public Sub PressedChanged_cdf6bef8(ByVal e As RibbonToggleButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing AndAlso GlobalProperties.CurrentTable.ListMode <> e.ToggleButton.Pressed Then
            GlobalProperties.CurrentTable.NeedSaveSetting = True
            GlobalProperties.CurrentTable.ListMode = e.ToggleButton.Pressed
        End If
    End Sub

    Public Sub Click_ce1b0c27(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.SetMergeMode()
    End Sub

    Public Sub PressedChanged_ceadf566(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_cf9dc9cd(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(4)
    End Sub

    Public Sub Click_d23ca3fb(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.LessThan(False)
    End Sub

    Public Sub Click_d2fa9caf(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterBoolean(True)
    End Sub

    Public Sub Click_d319757a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Values()
    End Sub

    Public Sub Click_d52fe045(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ImportFromText()
    End Sub

    Public Sub Click_d62af238(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.ModifyProperty()
    End Sub

    Public Sub Click_d6d0e674(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.Exit()
    End Sub

    Public Sub Click_d711e015(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing AndAlso GlobalProperties.CurrentTable.ColSel >= 0 Then
            Dim dc As DataCol = GlobalProperties.CurrentTable.Cols(GlobalProperties.CurrentTable.ColSel).DataCol
            dc.RaiseDataColChanged()
        End If
    End Sub

    Public Sub Click_d8adb4f4(ByVal e As ContextCommandEventArgs)
        Syscmd.Table.DockSetting()
    End Sub

    Public Sub Click_d8e5b317(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Click_d9237724(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameWeek()
    End Sub

    Public Sub Click_d92bd660(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.VBCode()
    End Sub

    Public Sub Click_d9cda940(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .DirectHighLight = Not .DirectHighLight
        End With
    End Sub

    Public Sub Click_d9e920e7(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Equal(True)
    End Sub

    Public Sub Click_da342953(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.DesignRibbonMenu()
    End Sub

    Public Sub Click_daca2173(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameHour()
    End Sub

    Public Sub Click_db1a3f85(ByVal e As RibbonToggleButtonEventArgs)
        Syscmd.Filter.StateFilter(StateFilterEnum.Modified)
    End Sub

    Public Sub Click_db3d7882(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.SetPortWatcher()
    End Sub

    Public Sub Click_dbc764f3(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Symbol()
    End Sub

    Public Sub Click_dd1b021a(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameDay()
    End Sub

    ''' <summary>
    ''' ShowRedundantValues in context form; Click_f66c92ec is the ribbon form.
    ''' </summary>
    Public Sub Click_dd417b08(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.ShowRedundantValues()
    End Sub

    Public Sub Click_de0e66e4(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.ShowHelpWindow()
    End Sub

    Public Sub Click_deafb57c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Reject()
    End Sub

    Public Sub Click_deb3cc2d(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub Click_e2237d8c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.RebuildGroupTable()
    End Sub

    ''' <summary>
    ''' Stores the pressed state in GlobalProperties.MarkModifedCell, then refreshes every table in
    ''' GlobalProperties.Tables. The new setting therefore shows in every grid, not just the current
    ''' one.
    ''' </summary>
    Public Sub PressedChanged_e234aa4c(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.MarkModifedCell = e.ToggleButton.Pressed
        For Each t As Table In GlobalProperties.Tables
            t.Refresh()
        Next
    End Sub

    Public Sub Click_e39502de(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Refresh()
    End Sub

    Public Sub Click_e3fb129b(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Replace()
    End Sub

    Public Sub Click_e5b6932d(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(5)
    End Sub

    Public Sub Click_e6d34fa9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.ModifyLookAndFeel()
    End Sub

    Public Sub PressedChanged_e723bd69(ByVal e As RibbonToggleButtonEventArgs)
        GlobalProperties.RaiseSystemEvent(GlobalProperties.CurrentTable, SystemEventTypeEnum.AfterSelRangeChange)
    End Sub

    Public Sub Click_e839ec78(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.Recyle()
    End Sub

    Public Sub Click_e8bf3e5e(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.NotEndsWith()
    End Sub

    Public Sub Click_e93dcf07(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(2)
    End Sub

    Public Sub Click_e99c1ff4(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.AddExpressionColumn()
    End Sub

    Public Sub Click_eb458678(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameQuarter()
    End Sub

    Public Sub Click_eb5c7f47(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.BarCode()
    End Sub

    Public Sub Click_eba7296d(ByVal e As RibbonButtonEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub Click_ec1c22ed(ByVal e As RibbonButtonEventArgs)
        Syscmd.Row.Load()
    End Sub

    Public Sub Click_ed569eb7(ByVal e As ContextCommandEventArgs)
        Syscmd.Row.Height()
    End Sub

    Public Sub Click_efdabd11(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByMonth(4)
    End Sub

    Public Sub Click_f0b962bf(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.ShowSameValues()
    End Sub

    Public Sub Click_f174c5ec(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.NotMoreThan(False)
    End Sub

    ''' <summary>
    ''' Flips AllowEdit on the current table's own DataTable, unlike Click_2f70c0db, which flips it
    ''' on GlobalProperties.DataTables.
    ''' </summary>
    Public Sub Click_f1962ffb(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then
            GlobalProperties.CurrentTable.DataTable.AllowEdit = Not GlobalProperties.CurrentTable.DataTable.AllowEdit
        End If
    End Sub

    Public Sub Click_f2028a87(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ExecuteSQL()
    End Sub

    Public Sub Click_f223f47c(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.AddDataTable()
    End Sub

    Public Sub Click_f22b1ab3(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(6)
    End Sub

    Public Sub Click_f24784c3(ByVal e As ContextCommandEventArgs)
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub Click_f30178a0(ByVal e As RibbonCheckBoxEventArgs)
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable.PrintInfo
            .PrintHeader = Not .PrintHeader
        End With
    End Sub

    Public Sub Click_f3978d60(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterByQuarter(3)
    End Sub

    Public Sub Click_f42955df(ByVal e As RibbonButtonEventArgs)
        If GlobalProperties.CurrentTable IsNot Nothing Then GlobalProperties.CurrentTable.DirectPrint(False, True)
    End Sub

    ''' <summary>
    ''' Starts a Process on a web page, in the same way as Click_86930aae.
    ''' </summary>
    Public Sub Click_f4735224(ByVal e As RibbonButtonEventArgs)
        Dim proc As New Process()
        proc.File = "http://www.vendor.example"
        proc.Start()
    End Sub

    Public Sub Click_f48a161d(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Hide()
    End Sub

    Public Sub Click_f48f87b5(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameQuarter()
    End Sub

    Public Sub Click_f4eec9f3(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.Rename()
    End Sub

    Public Sub Click_f571bd8d(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.ViewCode()
    End Sub

    Public Sub Click_f6352950(ByVal e As RibbonButtonEventArgs)
        Syscmd.Project.SwitchUser()
    End Sub

    Public Sub Click_f66c92ec(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.ShowRedundantValues()
    End Sub

    Public Sub Click_f6fa67eb(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Click_f745671e(ByVal e As RibbonButtonEventArgs)
        GlobalProperties.MainTable.SetFilterTree()
    End Sub

    Public Sub Click_f7cda9b9(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByMonth(1)
    End Sub

    Public Sub Click_f85adc99(ByVal e As RibbonButtonEventArgs)
        Syscmd.Table.Copy()
    End Sub

    Public Sub Click_f987d34e(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.Like()
    End Sub

    Public Sub Click_fac6df43(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.FilterByQuarter(3)
    End Sub

    ''' <summary>
    ''' A single click undoes, and DoubleClick_faefd87f on the same button redoes.
    ''' SystemIdle_c38fdfa4 enables the quick-access Undo and Redo buttons from CanUndo and CanRedo.
    ''' </summary>
    Public Sub Click_faefd87f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Undo()
    End Sub

    Public Sub DoubleClick_faefd87f(ByVal e As RibbonButtonEventArgs)
        Syscmd.Edit.Redo()
    End Sub

    Public Sub Click_fbbb4e90(ByVal e As ContextCommandEventArgs)
        Syscmd.Edit.Cut()
    End Sub

    Public Sub Click_fbbc4bf1(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.LessThan(True)
    End Sub

    Public Sub Click_fbfd2d4b(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.SameMonth()
    End Sub

    Public Sub Click_fc4ed209(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.UnLock()
    End Sub

    Public Sub Click_fce69aee(ByVal e As ContextCommandEventArgs)
        Syscmd.Filter.FilterBoolean(False)
    End Sub

    Public Sub Click_fd1f98b5(ByVal e As RibbonButtonEventArgs)
        Syscmd.Filter.SameYear()
    End Sub

    ''' <summary>
    ''' Another web link, started the same way as the other Process handlers.
    ''' </summary>
    Public Sub Click_fec22316(ByVal e As RibbonButtonEventArgs)
        Dim proc As New Process()
        proc.File = "http://www.publisher.example"
        proc.Start()
    End Sub

    ''' <summary>
    ''' Column lock in context form, also on Click_a0bb77c3. Click_50703971 and Click_fc4ed209
    ''' unlock.
    ''' </summary>
    Public Sub Click_ff495a1a(ByVal e As ContextCommandEventArgs)
        Syscmd.Column.Lock()
    End Sub

#Region "系统事件过程"

    ''' <summary>
    ''' 系统空闲时发生
    ''' </summary>
    Public Sub SystemIdle_c38fdfa4()
        ' Static locals keep each ribbon control across idle passes, so every string-keyed lookup
        ' runs once and then reuses the cached reference. Each cache is filled just before its
        ' first use. The routine writes a control property only when it differs from the model, so
        ' an idle pass with no state change assigns nothing.
        Static cmdUndo As RibbonMenu.Button
        Static cmdRedo As RibbonMenu.Button
        Static cmdPause As RibbonMenu.ToggleButton
        Static cmdBrowserMode As RibbonMenu.ToggleButton
        Static cmdRecordWindow As RibbonMenu.ToggleButton
        Static cmdSortAndFilter As RibbonMenu.ToggleButton
        Static cmdFilter As RibbonMenu.MenuButton
        Static cmdListMode As RibbonMenu.ToggleButton '启用列表模式

        ' Without a current table nothing is synced, and caches not yet filled stay Nothing until
        ' a table exists.
        If GlobalProperties.CurrentTable Is Nothing Then Exit Sub

        '启用列表模式
        If cmdListMode Is Nothing Then cmdListMode = DirectCast(GlobalProperties.RibbonTabs("Common").Groups("Edit").Items("ListMode"), RibbonMenu.ToggleButton)
        ' Shows CurrentTable.ListMode on the toggle. PressedChanged_cdf6bef8 handles the reverse
        ' direction and ignores this write because the two values then agree.
        If cmdListMode.Pressed <> GlobalProperties.CurrentTable.ListMode Then cmdListMode.Pressed = GlobalProperties.CurrentTable.ListMode

        If cmdSortAndFilter Is Nothing Then cmdSortAndFilter = DirectCast(GlobalProperties.RibbonTabs("Common").Groups("SortAndFilter").Items("Toggle"), RibbonMenu.ToggleButton)
        ' Filter > "" is true for any non-empty string. The button is pressed when a non-empty
        ' filter is applied or a non-empty sort is applied. A filter that is set but not applied
        ' falls through to the sort test. Example: Filter set, ApplyFilter False and Sort empty
        ' reach the Else, which unpresses the button and jumps past the press.
        If GlobalProperties.CurrentTable.Filter > "" AndAlso GlobalProperties.CurrentTable.ApplyFilter Then
            '有筛选条件
        ElseIf GlobalProperties.CurrentTable.Sort > "" AndAlso GlobalProperties.CurrentTable.ApplySort Then
            '有排序条件
        Else
            '没有筛选条件也没有排序条件,设置筛选/排序按钮为False
            If cmdSortAndFilter.Pressed Then cmdSortAndFilter.Pressed = False
            ' Skips the press below; the two empty branches above reach it by falling out of the
            ' If.
            GoTo SortAndFilterDone
        End If
        '有筛选或排序条件,设置筛选/排序按钮为True
        If cmdSortAndFilter.Pressed = False Then cmdSortAndFilter.Pressed = True
SortAndFilterDone:
        If cmdFilter Is Nothing Then cmdFilter = DirectCast(GlobalProperties.RibbonTabs("Common").Groups("SortAndFilter").Items("Filter"), RibbonMenu.MenuButton)
        ' The Filter menu needs both a current row and a selected column, the two values the
        ' filter menus index by Position and ColSel.
        If GlobalProperties.CurrentTable.Position < 0 OrElse GlobalProperties.CurrentTable.ColSel < 0 Then
            If cmdFilter.Enabled Then cmdFilter.Enabled = False
        Else
            If cmdFilter.Enabled = False Then cmdFilter.Enabled = True
        End If


        ' The Pause toggle shows MyTimers.Pause, which Click_7de5fa9a flips.
        If cmdPause Is Nothing Then cmdPause = DirectCast(GlobalProperties.RibbonTabs("Project").Groups("Timers").Items("Pause"), RibbonMenu.ToggleButton)
        If GlobalProperties.MyTimers.Pause Then
            If cmdPause.Pressed = False Then cmdPause.Pressed = True
        Else
            If cmdPause.Pressed Then cmdPause.Pressed = False
        End If


        ' BrowseMode is the inverse of DataTables.AllowEdit: it is pressed while editing is
        ' disabled.
        If cmdBrowserMode Is Nothing Then cmdBrowserMode = DirectCast(GlobalProperties.ConfigBar.Items("BrowseMode"), RibbonMenu.ToggleButton)
        If GlobalProperties.DataTables.AllowEdit Then
            If cmdBrowserMode.Pressed Then cmdBrowserMode.Pressed = False
        Else
            If cmdBrowserMode.Pressed = False Then cmdBrowserMode.Pressed = True
        End If

        ' RecordWindow mirrors RecordGridVisible on every pass, so it also follows the grid when
        ' something other than Click_163a3b1c opens or closes it.
        If cmdRecordWindow Is Nothing Then cmdRecordWindow = DirectCast(GlobalProperties.ConfigBar.Items("RecordWindow"), RibbonMenu.ToggleButton)
        If GlobalProperties.CurrentTable.RecordGridVisible Then
            If cmdRecordWindow.Pressed = False Then cmdRecordWindow.Pressed = True
        Else
            If cmdRecordWindow.Pressed Then cmdRecordWindow.Pressed = False
        End If



        ' Undo and Redo are cached together under the cmdUndo check, so both references are filled
        ' on the same pass.
        If cmdUndo Is Nothing Then
            cmdUndo = DirectCast(GlobalProperties.QAT.Items("Undo"), RibbonMenu.Button)
            cmdRedo = DirectCast(GlobalProperties.QAT.Items("Redo"), RibbonMenu.Button)
        End If
        If GlobalProperties.CurrentTable.CanUndo Then
            If cmdUndo.Enabled = False Then cmdUndo.Enabled = True
        Else
            If cmdUndo.Enabled Then cmdUndo.Enabled = False
        End If
        If GlobalProperties.CurrentTable.CanRedo Then
            If cmdRedo.Enabled = False Then cmdRedo.Enabled = True
        Else
            If cmdRedo.Enabled Then cmdRedo.Enabled = False
        End If

        With GlobalProperties.CurrentTable
            ' SysUpdatePrintInfo is set by CurrentTableChanged_c38fdfa4 and cleared here before
            ' the copy. The fifteen Print tab check boxes are therefore loaded from the new
            ' table's PrintInfo once per table change. The toggle handlers invert flags instead of
            ' reading Checked, so they depend on this load to start both sides equal.
            If GlobalProperties.Vars.Var("SysUpdatePrintInfo") = True Then
                GlobalProperties.Vars.Var("SysUpdatePrintInfo") = False
                With .PrintInfo
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("OnlySelected"), RibbonMenu.CheckBox).Checked = .OnlySelectedRows
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("FitIntoPage"), RibbonMenu.CheckBox).Checked = .FitIntoPage
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("ExtendMemoRow"), RibbonMenu.CheckBox).Checked = .ExtendMemoRow
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("AdjustFontSize"), RibbonMenu.CheckBox).Checked = .AdjustFontSize
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("PrintFixedCols"), RibbonMenu.CheckBox).Checked = .PrintFixedCols
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("WrapMemo"), RibbonMenu.CheckBox).Checked = .WrapMemo
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("PrintTitle"), RibbonMenu.CheckBox).Checked = .PrintTitle
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("PrintHeader"), RibbonMenu.CheckBox).Checked = .PrintHeader
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("QuickSetting").Items("PrintFooter"), RibbonMenu.CheckBox).Checked = .PrintFooter
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("DirectFitIntoPage"), RibbonMenu.CheckBox).Checked = .DirectFitIntoPage
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("DirectFitIntoOnePage"), RibbonMenu.CheckBox).Checked = .DirectFitIntoOnePage
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("DirectExtendLastCol"), RibbonMenu.CheckBox).Checked = .DirectExtendLastCol
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("DirectPrintHeader"), RibbonMenu.CheckBox).Checked = .DirectPrintHeader
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("DirectPrintFooter"), RibbonMenu.CheckBox).Checked = .DirectPrintFooter
                    DirectCast(GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("DirectHighLight"), RibbonMenu.CheckBox).Checked = .DirectHighLight
                End With
            End If

            ' The aggregate refresh runs only after AfterSelRangeChange_c38fdfa4 has armed it for
            ' a multi-cell, all-numeric selection.
            If CBool(GlobalProperties.Vars.Var("SysUpdateAggregate")) = True Then
                ' While any mouse button or modifier key is held, the routine exits before
                ' clearing the flag. A drag or Shift-extended selection is therefore not
                ' aggregated on every tick; the work happens on the first idle pass after release.
                ' Anything placed after this test in SystemIdle is skipped during that time too.
                If System.Windows.Forms.Control.MouseButtons <> System.Windows.Forms.MouseButtons.None _
                    OrElse System.Windows.Forms.Control.ModifierKeys <> System.Windows.Forms.Keys.None Then Exit Sub
                Dim sbMessage As String = ""
                ' The flag is cleared before computing, so one selection yields one pass. The
                ' message is written only if the Aggregate toggle is pressed.
                GlobalProperties.Vars.Var("SysUpdateAggregate") = False
                Dim cg As RibbonMenu.Group = GlobalProperties.RibbonTabs("Other").Groups("Aggregate")
                Dim tb As RibbonMenu.ToggleButton = DirectCast(cg.Items("Aggregate"), RibbonMenu.ToggleButton)
                ' With the Aggregate toggle off, the status slot keeps what
                ' AfterSelRangeChange_c38fdfa4 left there, an empty string.
                If tb.Pressed Then
                    tb = Nothing
                    ' Each checked box appends "label:value " computed over the rectangle
                    ' TopRow..BottomRow by LeftCol..RightCol. The labels are 计数 (count), 累计 (sum),
                    ' 平均 (average), 最大 (maximum) and 最小 (minimum). Example: with Count and Sum
                    ' checked, if Aggregate returns 3 and 10, the message is "计数:3 累计:10 " with a
                    ' trailing space.
                    If DirectCast(cg.Items("Count"), RibbonMenu.CheckBox).Checked Then sbMessage &= "计数:" & .Aggregate(AggregateEnum.Count, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(cg.Items("Sum"), RibbonMenu.CheckBox).Checked Then sbMessage &= "累计:" & .Aggregate(AggregateEnum.Sum, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(cg.Items("Average"), RibbonMenu.CheckBox).Checked Then sbMessage &= "平均:" & .Aggregate(AggregateEnum.Average, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(cg.Items("Max"), RibbonMenu.CheckBox).Checked Then sbMessage &= "最大:" & .Aggregate(AggregateEnum.Max, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(cg.Items("Min"), RibbonMenu.CheckBox).Checked Then sbMessage &= "最小:" & .Aggregate(AggregateEnum.Min, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    Dim mbOther As RibbonMenu.MenuButton = DirectCast(cg.Items("Other"), RibbonMenu.MenuButton)
                    ' The toggles in the Other menu add 标准差 (standard deviation), 总体标准差
                    ' (population standard deviation), 方差 (variance) and 总体方差 (population
                    ' variance). They appear in that order, after the check-box figures.
                    If DirectCast(mbOther.Items("Std"), RibbonMenu.ToggleButton).Pressed Then sbMessage &= "标准差:" & .Aggregate(AggregateEnum.Std, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(mbOther.Items("StdPop"), RibbonMenu.ToggleButton).Pressed Then sbMessage &= "总体标准差:" & .Aggregate(AggregateEnum.StdPop, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(mbOther.Items("Var"), RibbonMenu.ToggleButton).Pressed Then sbMessage &= "方差:" & .Aggregate(AggregateEnum.Var, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    If DirectCast(mbOther.Items("VarPop"), RibbonMenu.ToggleButton).Pressed Then sbMessage &= "总体方差:" & .Aggregate(AggregateEnum.VarPop, .TopRow, .LeftCol, .BottomRow, .RightCol) & " "
                    mbOther = Nothing
                    cg = Nothing
                    ' Message3 is the same status-bar slot that AfterSelRangeChange_c38fdfa4
                    ' clears on every selection change.
                    RibbonMenu.StatusBar.Message3 = sbMessage
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' 当前表更改时发生
    ''' </summary>
    Public Sub CurrentTableChanged_c38fdfa4()

        ' Only raises the flag. SystemIdle_c38fdfa4 does the check-box copy on its next pass, by
        ' which time the new table is already current.
        GlobalProperties.Vars.Var("SysUpdatePrintInfo") = True
    End Sub

    ''' <summary>
    ''' 当前表的选择范围更改时发生
    ''' </summary>
    Public Sub AfterSelRangeChange_c38fdfa4(ByVal e As TableEventArgs)

        ' Clears the old figures and disarms the refresh first, so every exit below leaves an
        ' empty status slot and no pending aggregate.
        RibbonMenu.StatusBar.Message3 = ""
        GlobalProperties.Vars.Var("SysUpdateAggregate") = False
        ' Ignores selection changes in tables that are not current, and exits when there is no
        ' current table.
        If e.Table IsNot GlobalProperties.CurrentTable OrElse GlobalProperties.CurrentTable Is Nothing Then Exit Sub
        With GlobalProperties.CurrentTable
            ' A single cell, with matching top and bottom rows and matching left and right
            ' columns, is not aggregated.
            If .TopRow = .BottomRow AndAlso .LeftCol = .RightCol Then Exit Sub
            Dim i As Integer
            ' Every column in LeftCol..RightCol from index 1 upward must be numeric; indexes below
            ' 1 are skipped. Example: columns 0 to 3, with 1, 2 and 3 numeric, arm the refresh.
            ' Columns 2 to 4 with column 3 holding text exit and leave it off.
            For i = .LeftCol To .RightCol
                If i < 1 Then Continue For
                If .Cols(i).IsNumeric = False Then Exit Sub
            Next
            ' Reached only when no column failed the numeric test; SystemIdle_c38fdfa4 computes
            ' the figures later.
            GlobalProperties.Vars.Var("SysUpdateAggregate") = True
        End With
    End Sub

    ''' <summary>
    ''' 加载时发生
    ''' </summary>
    Public Sub Load_c38fdfa4()
        ' Adapts the ribbon to the screen. Working areas wider than 1024 get drop arrows on both
        ' Other items. At 1024 or less, the Statistic item's text is set to 数据 统计 (data
        ' statistics) instead.
        If SysInfo.WorkingAreaWidth > 1024 Then
            GlobalProperties.RibbonTabs("Common").Groups("Data").Items("Other").ArrowVisible = True
            GlobalProperties.RibbonTabs("Common").Groups("Edit").Items("Other").ArrowVisible = True
        Else
            GlobalProperties.RibbonTabs("Common").Groups("Statisic").Items("Statistic").Text = "数据 统计"
        End If

        '在120DPI下隐藏一些元素,避免折叠
        If SysInfo.ScreenDpiX = 120 Then
            '在120 DPI下，如果工作区宽度不超过1024，就隐藏一些图标和元素
            If SysInfo.WorkingAreaWidth <= 1024 Then
                ' At 120 DPI with a width of 1024 or less, three Statisic items auto-hide their
                ' text. The Timers group, MoveLeft, MoveRight, the divider 分割条11 and both
                ' QuickPrint buttons are hidden. These group and item keys must match the ribbon
                ' design.
                With GlobalProperties.RibbonTabs("Common").Groups("Statisic")
                    .Items("ToExcel").AutoHideText = True
                    .Items("Chart").AutoHideText = True
                    .Items("Report").AutoHideText = True
                End With
                GlobalProperties.RibbonTabs("Project").Groups("Timers").Visible = False
                GlobalProperties.RibbonTabs("Table").Groups("Table").Items("分割条11").Visible = False
                GlobalProperties.RibbonTabs("Table").Groups("Table").Items("MoveLeft").Visible = False
                GlobalProperties.RibbonTabs("Table").Groups("Table").Items("MoveRight").Visible = False
                GlobalProperties.RibbonTabs("Print").Groups("Print").Items("QuickPrint").Visible = False
                GlobalProperties.RibbonTabs("Print").Groups("Print").Items("Separator").Visible = False
                GlobalProperties.RibbonTabs("Print").Groups("DirectPrint").Items("QuickPrint").Visible = False
            End If
            ' Still at 120 DPI, widths up to 1152 also lose the Watcher group and the Excel Event
            ' item with its divider. A 1024 screen passes both tests and loses both sets.
            If SysInfo.WorkingAreaWidth <= 1152 Then
                GlobalProperties.RibbonTabs("Project").Groups("Watcher").Visible = False
                GlobalProperties.RibbonTabs("Print").Groups("Excel").Items("Event").Visible = False
                GlobalProperties.RibbonTabs("Print").Groups("Excel").Items("分割条10").Visible = False

            End If
        End If

        ' QuickStatistic is hidden below 1280 at any DPI, and also at exactly 1280 when the DPI is
        ' 120.
        If SysInfo.WorkingAreaWidth < 1280 Then
            GlobalProperties.RibbonTabs("Common").Groups("QuickStatistic").Visible = False
        End If

        If SysInfo.WorkingAreaWidth = 1280 AndAlso SysInfo.ScreenDpiX = 120 Then
            GlobalProperties.RibbonTabs("Common").Groups("QuickStatistic").Visible = False
        End If

        ' ToggleMergeMode is hidden up to 1366 at 120 DPI, which only shows when its group is
        ' still visible. Example: 1366 at 120 DPI keeps QuickStatistic but drops this item, while
        ' 1280 at 96 DPI keeps both.
        If SysInfo.WorkingAreaWidth <= 1366 AndAlso SysInfo.ScreenDpiX = 120 Then
            GlobalProperties.RibbonTabs("Common").Groups("QuickStatistic").Items("ToggleMergeMode").Visible = False
        End If

        ' The Range context menu is filled from items of the Cell menu, and only when it is empty,
        ' so running Load again does not add them twice. The False passed with Cut is forwarded
        ' unchanged; the other seven Adds use the one-argument form.
        Dim cm As RibbonMenu.ContextMenu = GlobalProperties.ContextMenus.Items("Range")

        If cm.Items.Count = 0 Then
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("Cut"), RibbonMenu.ContextCommand), False)
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("Copy"), RibbonMenu.ContextCommand))
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("Paste"), RibbonMenu.ContextCommand))

            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("RowMenu"), RibbonMenu.ContextCommand))
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("ColMenu"), RibbonMenu.ContextCommand))
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("Ascending"), RibbonMenu.ContextCommand))
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("Descending"), RibbonMenu.ContextCommand))
            cm.Items.Add(DirectCast(GlobalProperties.ContextMenus.Items("Cell").Items("UnSort"), RibbonMenu.ContextCommand))
        End If

    End Sub

#End Region


#End Region


End Module
