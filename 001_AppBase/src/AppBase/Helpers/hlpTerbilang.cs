using System;
using System.Globalization;
using System.Text;

namespace APPBASE.Helpers
{
    /// <summary>
    /// An amount in Indonesian words ("terbilang"): 1500250 gives "satu juta lima ratus ribu dua
    /// ratus lima puluh"; the decimals follow "koma" digit by digit (12.5 gives "dua belas koma
    /// lima").
    /// </summary>
    public class hlpTerbilang
    {
        private static readonly string[] SATUAN = { "nol", "satu", "dua", "tiga", "empat", "lima", "enam", "tujuh",
            "delapan", "sembilan", "sepuluh", "sebelas" };
        private static readonly string[] RIBUAN = { "", "ribu", "juta", "miliar", "triliun", "kuadriliun",
            "kuintiliun", "sekstiliun", "septiliun", "oktiliun" };

        private readonly decimal? nNilai;

        public hlpTerbilang(decimal? pnNilai)
        {
            nNilai = pnNilai;
        }

        public string Hasil()
        {
            if (nNilai == null)
                return "";
            decimal lnNilai = Math.Abs(nNilai.Value);
            decimal lnBulat = Math.Truncate(lnNilai);
            StringBuilder lsHasil = new StringBuilder(nNilai < 0 ? "minus " : "");
            lsHasil.Append(lnBulat == 0 ? SATUAN[0] : bilangan(lnBulat));
            string lsDesimal = (lnNilai - lnBulat).ToString(CultureInfo.InvariantCulture).TrimEnd('0');
            if (lsDesimal.Length > 2)
            {
                lsHasil.Append(" koma");
                foreach (char lcDigit in lsDesimal.Substring(2))
                    lsHasil.Append(" ").Append(SATUAN[lcDigit - '0']);
            }
            return lsHasil.ToString();
        }

        /// <summary>
        /// A whole number above zero, in groups of three digits: ribu, juta, miliar, ...
        /// </summary>
        private static string bilangan(decimal pnBulat)
        {
            string lsHasil = "";
            for (int i = 0; pnBulat > 0; i++, pnBulat = Math.Truncate(pnBulat / 1000))
            {
                int lnGroup = (int)(pnBulat % 1000);
                if (lnGroup == 0)
                    continue;
                string lsGroup = (i == 1 && lnGroup == 1) ? "seribu" : (ratusan(lnGroup) + " " + RIBUAN[i]).Trim();
                lsHasil = (lsGroup + " " + lsHasil).Trim();
            }
            return lsHasil;
        }

        /// <summary>
        /// 1 to 999: seratus, dua ratus, sebelas, dua belas, dua puluh satu, ...
        /// </summary>
        private static string ratusan(int pnAngka)
        {
            int lnRatus = pnAngka / 100, lnSisa = pnAngka % 100;
            string lsHasil = lnRatus == 0 ? "" : lnRatus == 1 ? "seratus" : SATUAN[lnRatus] + " ratus";
            string lsSisa = lnSisa == 0 ? ""
                : lnSisa < 12 ? SATUAN[lnSisa]
                : lnSisa < 20 ? SATUAN[lnSisa - 10] + " belas"
                : SATUAN[lnSisa / 10] + " puluh" + (lnSisa % 10 == 0 ? "" : " " + SATUAN[lnSisa % 10]);
            return (lsHasil + " " + lsSisa).Trim();
        }
    }
}
