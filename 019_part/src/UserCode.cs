/*
 * Grid event handlers: 用户组 cells get a dropdown filled from the 用户组 table, new rows start with
 * 不可编辑 set to true, and 表名 edits are refused while the current 用户组 row has no group.
 */
using System.Windows.Forms;
using System.Data;
using System.Drawing.Drawing2D;
using Microsoft.VisualBasic.CompilerServices;

using Evvivia;
using Evvivia.Database;

[StandardModule, OptionText]
public sealed class UserCode
{
    public static void PrepareEdit(RowColEventArgs e)
    {
        // The name match ignores case because the third argument is true.
        if (Operators.CompareString(e.Col.Name, "用户组", true) == 0)
        {
            e.Col.ComboList = OO_00oOO.DataTables["用户组"].SQLGetComboListString("用户组", "", "");
        }
    }
    public static void DataRowAdding(DataRowEventArgs e)
    {
        e.DataRow["不可编辑"] = true;
    }

    public static void StartEdit(RowColEventArgs e)
    {
        if (Operators.CompareString(e.Col.Name, "表名", true) == 0)
        {
            if (OO_00oOO.Tables["用户组"].Current.get_IsNull("用户组"))
            {
                e.Cancel = true;
                MessageBox.Show("请先 填写或选择 用户组");
            }
        }
    }

}
