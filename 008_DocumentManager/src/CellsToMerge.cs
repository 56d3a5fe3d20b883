namespace DocumentManager
{
    /// <summary>
    /// A block of cells to merge, from the top-left cell (RowFrom, CellFrom) to the bottom-right
    /// one (RowTo, CellTo), and the borders (Bottom, Left, Right, Top) to turn off on the merged
    /// cell, or null to leave them.
    /// </summary>
    public class CellsToMerge
    {
        private int _rowFrom;
        public int RowFrom
        {
            get { return _rowFrom; }
            set { _rowFrom = value; }
        }

        private int _cellFrom;
        public int CellFrom
        {
            get { return _cellFrom; }
            set { _cellFrom = value; }
        }

        private int _rowTo;
        public int RowTo
        {
            get { return _rowTo; }
            set { _rowTo = value; }
        }

        private int _cellTo;
        public int CellTo
        {
            get { return _cellTo; }
            set { _cellTo = value; }
        }

        private bool[] _cellBordersOff;
        public bool[] CellBordersOff
        {
            get { return _cellBordersOff; }
            set { _cellBordersOff = value; }
        }
    }
}
