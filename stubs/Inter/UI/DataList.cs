// Stands in for Inter.UI.DataList<T> of the Inter framework: a page of rows of a query for a
// list on a page. A subclass gives the query and the paging: PageIndex from 1, PageSize rows a
// page (0: all rows), RecordCount (0: counted here and stored back).
using System.Collections.Generic;
using Inter.Data.Mapping;
using Inter.Data.SqlQuery;

namespace Inter.UI
{
    public abstract class DataList<T> where T : class, IDataModel<T>, new()
    {
        Execution<T> exec;
        List<T> rows;

        public abstract int Mid { get; }

        protected abstract int PageIndex { get; }

        protected abstract int PageSize { get; }

        protected abstract int RecordCount { get; set; }

        protected abstract DataQuery<T> Query { get; }

        protected Execution<T> ExecData
        {
            get
            {
                if (exec == null) exec = new Execution<T>();
                return exec;
            }
        }

        /// <summary>The rows of the page, read once.</summary>
        public IEnumerable<T> list
        {
            get
            {
                if (rows == null)
                {
                    if (PageSize > 0)
                    {
                        if (RecordCount <= 0) RecordCount = Query.CountRows();
                        rows = Query.Page(PageIndex, PageSize);
                    }
                    else
                    {
                        rows = new List<T>(Query);
                        RecordCount = rows.Count;
                    }
                }
                return rows;
            }
        }
    }
}
