using System;
using System.Collections;
using System.Windows.Forms;

namespace tester
{
    /// <summary>
    /// ListViewで、指定した列をクリックした時に自動的にソートし、
    /// もう一度クリックすると逆順にするクラス(ListViewItemComparer.cs)
    /// (.NET Framework 1.1以降で動作)
    /// </summary>
    public class ListViewItemComparer : IComparer
    {
        /// <summary>
        /// 比較モード
        /// </summary>
        public enum ComparerMode
        {
            String,     // 文字列
            Integer,    // 整数
            DateTime    // 日時
        };


        /// <summary>
        /// プロパティ Column
        /// </summary>
        private int _column;       // 指定列
        public int Column
        {
            get { return _column; }
            set
            {
                // Setting the same column again flips Ascending and Descending. A new column keeps
                // the current order, and None is never flipped.
                if (_column == value)
                {
                    if (_order == SortOrder.Ascending)
                        _order = SortOrder.Descending;
                    else if (_order == SortOrder.Descending)
                        _order = SortOrder.Ascending;
                }
                _column = value;
            }

        }

        /// <summary>
        /// プロパティ Order
        /// </summary>
        private SortOrder _order = new SortOrder();    // ソート順(昇順/降順)
        public SortOrder Order
        {
            get { return _order; }
            set { _order = value; }
        }

        /// <summary>
        /// プロパティ Mode
        /// </summary>
        private ComparerMode _mode;  // ListViewの列値の比較モード
        public ComparerMode Mode
        {
            get { return _mode; }
            set { _mode = value; }
        }

        /// <summary>
        /// プロパティ ColumnModes
        /// </summary>
        private ComparerMode[] _columnModes;  // ListViewの列値の比較モード(列で指定)

        public ComparerMode[] ColumnModes
        {
            set { _columnModes = value; }
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="col">指定列</param>
        /// <param name="ord">ソート順</param>
        /// <param name="cmod">比較モード</param>
        public ListViewItemComparer(int col, SortOrder ord, ComparerMode cmod)
        {
            // The fields are set directly, so the constructor never triggers the Column toggle.
            _column = col;
            _order = ord;
            _mode = cmod;
        }
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ListViewItemComparer()
        {
            _column = 0;
            _order = SortOrder.Ascending;
            _mode = ComparerMode.String;
        }

        /// <summary>
        /// xがyより小さいときは-1、xとyが同じときは0、xがyより大きいときは1を返す
        /// </summary>
        public int Compare(object x, object y)
        {
            // ソート順が「無し」なら、比較しない
            if (_order == SortOrder.None)
            {
                // With None, every pair compares equal.
                return 0;
            }

            int result = 0;

            // ListViewItemの取得
            ListViewItem itemx = (ListViewItem)x;
            ListViewItem itemy = (ListViewItem)y;

            // 列ごとの比較モードの設定値があるとき、比較モード設定
            ComparerMode mode = _mode;
            if (_columnModes != null && _columnModes.Length > _column)
            {
                // The per-column mode applies to this comparison only; Mode keeps the caller's
                // mode, which a column past the array's end uses.
                mode = _columnModes[_column];
            }

            // 列の値を比較
            switch (mode)
            {
                case ComparerMode.String:
                    // String.Compare uses the current culture.
                    result = String.Compare(itemx.SubItems[_column].Text, itemy.SubItems[_column].Text);
                    break;
                case ComparerMode.Integer:
                    // Int32.Parse throws on empty or unparsable cell text, and the exception
                    // propagates out of Compare.
                    result = Int32.Parse(itemx.SubItems[_column].Text).CompareTo(Int32.Parse(itemy.SubItems[_column].Text));
                    break;
                case ComparerMode.DateTime:
                    // An empty or unparsable date (the date attribute is optional) counts as
                    // DateTime.MinValue, so it sorts before every date.
                    DateTime datex, datey;
                    DateTime.TryParse(itemx.SubItems[_column].Text, out datex);
                    DateTime.TryParse(itemy.SubItems[_column].Text, out datey);
                    result = DateTime.Compare(datex, datey);
                    break;
            }

            // 降順の場合は、比較結果を反対にする
            if (_order == SortOrder.Descending)
            {
                result = -result;
            }
            return result;
        }
    }
}
