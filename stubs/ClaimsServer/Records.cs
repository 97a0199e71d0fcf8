using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace ClaimsServer
{
    /// <summary>
    /// The server's records: one tab-separated UTF-8 file per kind in the data folder, its first
    /// line naming the columns. Every request reads them afresh, so a seed file written while the
    /// server runs takes effect at once. The server writes back only what a request changes.
    /// </summary>
    public sealed class Records
    {
        /// <summary>The columns of each record file, in the order the server writes them.</summary>
        public static readonly Dictionary<string, string[]> Layout = new Dictionary<string, string[]>
        {
            // offices: the office numbers (事業所番号) the user may act for, comma-separated.
            { "users", new[] { "userId", "password", "offices" } },
            // tenkenKekka: the form of the inspection result, "zip" or "kcps" (encrypted for the claim's
            // signing certificate, shinsei/<toutatsuBangou>/shomei.cer), empty for none yet.
            { "claims", new[] { "toutatsuBangou", "jigyoushoBangou", "todouhukenCode", "seikyuuNengetsu",
                "kihonStatusCode", "kihonStatusMei", "subStatusCode", "subStatusMei",
                "errorMessageId", "errorMessage", "toutatsuNichiji", "tenkenKekka" } },
            // Written by a cancellation request; kekkaFlag "1" = cancelled.
            { "cancels", new[] { "torikeshiToutatsuBangou", "toutatsuBangou", "iraiNichiji", "kekkaFlag" } },
            // fileName: the document's file in tsuuchi/. juryouKakuninJoutaiCode "0" not yet received, "1" received.
            { "tsuuchi", new[] { "tsuuchiBunshoBangou", "jigyoushoBangou", "shoriTaishouNengetsu", "shoruiMei",
                "dataTypeMei", "shokuinHakkouNichiji", "fileName", "juryouKakuninJoutaiCode", "juryouKakuninNichiji" } },
            // jigyoushoNo empty = for every user; tenpuFileMei: up to five names, "|"-separated, files in oshirase/<oshiraseBangou>/;
            // shiteiUserCode "1" = a notice that the library replaces as a whole on each fetch, empty = "0".
            { "oshirase", new[] { "oshiraseBangou", "jigyoushoNo", "title", "naiyou", "teijiKaishibi", "teijiShuuryoubi",
                "hyoujiYouShiteiNichiji", "shiteiNichiji", "categoryCode", "categoryMei", "subCategoryMei",
                "shinchakuJouhouFlag", "sagyouIraiFlag", "shikibetsuKubun", "tenpuFileMei", "shiteiUserCode" } },
            // Written when a user marks a notice read, with the notice's display time then.
            { "kidoku", new[] { "userId", "oshiraseBangou", "hyoujiYouShiteiNichiji" } },
        };

        public Records(string folder)
        {
            Folder = Path.GetFullPath(folder);
            Directory.CreateDirectory(Folder);
        }

        public string Folder { get; }

        public string PathOf(params string[] parts)
        {
            return Path.Combine(new[] { Folder }.Concat(parts).ToArray());
        }

        /// <summary>The rows of one record file, each keyed by column name ("" where a line is short).</summary>
        public List<Dictionary<string, string>> Read(string kind)
        {
            var rows = new List<Dictionary<string, string>>();
            string file = PathOf(kind + ".tsv");
            if (!File.Exists(file)) return rows;
            string[] lines = File.ReadAllLines(file, Encoding.UTF8);
            if (lines.Length == 0) return rows;
            string[] columns = lines[0].Split('\t');
            foreach (string line in lines.Skip(1).Where(l => l.Trim().Length > 0))
            {
                string[] cells = line.Split('\t');
                var row = new Dictionary<string, string>();
                foreach (string column in Layout[kind]) row[column] = "";
                for (int i = 0; i < columns.Length; i++) row[columns[i]] = i < cells.Length ? cells[i] : "";
                rows.Add(row);
            }
            return rows;
        }

        public void Write(string kind, IEnumerable<Dictionary<string, string>> rows)
        {
            string[] columns = Layout[kind];
            var lines = new List<string> { string.Join("\t", columns) };
            lines.AddRange(rows.Select(r => string.Join("\t", columns.Select(c => r.TryGetValue(c, out string v) ? v : ""))));
            File.WriteAllLines(PathOf(kind + ".tsv"), lines, new UTF8Encoding(false));
        }

        public void Add(string kind, Dictionary<string, string> row)
        {
            var rows = Read(kind);
            rows.Add(row);
            Write(kind, rows);
        }

        /// <summary>The user of users.tsv with that ID and password, or null.</summary>
        public Dictionary<string, string> User(string id, string password)
        {
            return id.Length == 0 ? null : Read("users").FirstOrDefault(u => u["userId"] == id && u["password"] == password);
        }

        /// <summary>A user's office numbers: the offices column, comma-separated.</summary>
        public static string[] Offices(Dictionary<string, string> user)
        {
            return user["offices"].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(o => o.Trim()).ToArray();
        }

        /// <summary>A new arrival number: the time as yyyyMMddHHmmss and a 5-digit serial (19 digits).</summary>
        public string NewToutatsuBangou()
        {
            string stamp = DateTime.Now.ToString("yyyyMMddHHmmss");
            var used = new HashSet<string>(Read("claims").Select(r => r["toutatsuBangou"])
                .Concat(Read("cancels").Select(r => r["torikeshiToutatsuBangou"])));
            int serial = 0;
            while (used.Contains(stamp + serial.ToString("00000"))) serial++;
            return stamp + serial.ToString("00000");
        }
    }
}
