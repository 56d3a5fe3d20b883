/*
 * Page base that adds nothing at init and exposes the current HttpContext through context, read
 * from HttpContext.Current on each access.
 */
using System;
using Inter.Data.Mapping;
using Inter.UI;
using System.Xml.Serialization;
using System.Web;
using System.Web.UI;

namespace AppBase
{
    public class PlatBase : Page
    {
        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
        }

        protected HttpContext context
        {
            get
            {
                return HttpContext.Current;
            }
        }
    }
}
