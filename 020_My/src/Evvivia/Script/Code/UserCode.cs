/*
 * Static handlers for Evvivia table events: StartEdit receives a row-and-column event and branches
 * on the edited column's name, and BeforeSaveDataRow receives a data-row event.
 */
using Evvivia;
using Evvivia.Database;
using Evvivia.Entities;
using Evvivia.Services;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Font = System.Drawing.Font;
using Image = System.Drawing.Image;
using Matrix = System.Drawing.Drawing2D.Matrix;
using My;
using com.kingnergy.evvivia.TableUtil;

namespace Evvivia.Script.Code
{
//<OPTION ON>
    [Microsoft.VisualBasic.CompilerServices.StandardModule()]
    public sealed class UserCode
    {
        public static void StartEdit(RowColEventArgs e)
        {
            // The column is matched by its exact name string, so renaming a column in the table
            // means updating these case labels to match.
            switch (e.Col.Name)
            {
                case "产品大类":
                case "产品小类":
                case "产品名称":
                case "产品规格":
                case "产品单位":
                case "产品编码":
                case "订单号":
                case "交货日期":
                case "订单数量":
                    break;
            }
        }
        public static void BeforeSaveDataRow(DataRowEventArgs e)
        {
}
    }
//<OPTION OFF>
}
