/*
 * Builds an in-memory grid of columns and cells for a prospectus from two DataTables: dtTassonomia
 * rows point to a parent through their Link field, forming a tree, and dtLabel supplies header
 * text. GetInfoProspetto walks that tree depth-first from a given id. It turns column rows into
 * Colonna objects with header cells, and cell rows into Cella objects placed in the column they
 * link to, padding gaps by Ordine. Both tables must be set before the call, and the Tabella passed
 * in collects every column and cell across the recursion. SetMaxColumn can then pad all columns to
 * one length, and CloneColumn appends a copy of an existing column.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace TassonomieXBRL
{
    public class Prospetto
    {
        public DataTable dtTassonomia { get; set; }
        public DataTable dtLabel { get; set; }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a quoted DataTable.Select filter
        /// literal, e.g. O'Neil becomes O''Neil; null passes through and concatenates as empty
        /// text.
        /// </summary>
        private static string EscapeFilterValue(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Rows whose Link equals tassonominaId are handled in Ordine then ID order, and after each
        /// row the method calls itself with that row's TassonomiaId, so a row's children are placed
        /// before its next sibling. i is local to each call and tracks the next expected Ordine for
        /// padding within that call.
        /// </summary>
        public void GetInfoProspetto(string tassonominaId, Tabella tabella)
        {
            int i = 0;
            var dr = dtTassonomia.Select("Link = '" + EscapeFilterValue(tassonominaId) + "'", "Ordine,ID");
            foreach (DataRow row in dr)
            {
                Colonna colonna = null;
                string contenuto = "";
                i = i + 1;
                if (row["Tipo"].ToString() == "Colonna" || row["Tipo"].ToString() == "Colonna-Line")
                {
                    // The first column row also creates the row-header column at index 0, holding
                    // one header cell, so data columns start at index 1.
                    if (tabella.Colonne.Count == 0)
                    {
                        tabella.Colonne.Add(new Colonna(tabella.Colonne.Count, "IntestazioneRighe", "Colonna"));
                        tabella.Colonne["IntestazioneRighe"].Celle.Add(new Cella(0, tabella.TabellaId, "Intestazione_Riga", "", 0, 0, "", "S", "", 0, Convert.ToInt32(row["Ordine"])));
                    }
                    // A Colonna-Line row that has siblings adds a total column headed "Totale"
                    // before its own column; a row with no siblings gets no total column.
                    if (row["Tipo"].ToString() == "Colonna-Line" && dr.Length > 1)
                    {
                        colonna = new Colonna(tabella.Colonne.Count, "ColonnaLineTotale", row["Tipo"].ToString());
                        tabella.Colonne.Add(colonna);
                        Cella cellaLine = new Cella(colonna.Celle.Count, tabella.TabellaId, colonna.ColonnaId, "Intestazione_Colonna", colonna.Id, colonna.Celle.Count, "", "S", "Totale", 1, Convert.ToInt32(row["Ordine"]));
                        colonna.Celle.Add(cellaLine);
                    }
                    colonna = new Colonna(tabella.Colonne.Count, row["TassonomiaId"].ToString(), row["Tipo"].ToString());
                    tabella.Colonne.Add(colonna);
                    contenuto = "";
                    // Header text comes from the first label row for the TassonomiaId, with
                    // "(colonna)" removed and trimmed; Colonna-Line headers show "*" instead, and
                    // with no label row the header stays empty.
                    var drLabel = dtLabel.Select("TassonomiaId ='" + EscapeFilterValue(row["TassonomiaId"].ToString()) + "'");
                    if (drLabel.Length > 0)
                    {
                        contenuto = drLabel[0]["Descrizione"].ToString();
                        contenuto = contenuto.Replace("(colonna)", "").Trim();
                        if (row["Tipo"].ToString() == "Colonna-Line")
                            contenuto = "*";
                    }
                    Cella cella = new Cella(colonna.Celle.Count, tabella.TabellaId, colonna.ColonnaId, "Intestazione_Colonna", colonna.Id, colonna.Celle.Count, "", "S", contenuto, 1, Convert.ToInt32(row["Ordine"]));
                    // Id and TassonomiaId are not constructor parameters, so they are set after
                    // construction.
                    cella.Id = row["Id"].ToString();
                    cella.TassonomiaId = row["TassonomiaId"].ToString();
                    colonna.Celle.Add(cella);
                }
                if (row["Tipo"].ToString() == "Cella" || row["Tipo"].ToString() == "Cella-Etichetta")
                {
                    // Style 2 marks a cell linked directly to a column; style 3 marks one whose
                    // Link names a cell already in some data column, found through FindByCellaId.
                    int styleId = 2;
                    colonna = tabella.Colonne[row["Link"].ToString()];
                    // The string indexer returns null when no column has this ColonnaId.
                    if (colonna == null)
                    {
                        colonna = tabella.Colonne.FindByCellaId(row["Link"].ToString());
                        styleId = 3;

                    }
                    // Rows matching neither lookup add nothing here, though their children are
                    // still visited by the recursive call at the end of the loop.
                    if (colonna != null)
                    {
                        int ordine = Convert.ToInt32(row["Ordine"]);
                        // Empty cells fill Ordine gaps: with i at 1 and Ordine 4, cells with
                        // Ordine 1, 2 and 3 are added before this one, and i jumps to 4, so the
                        // next row in this call starts from 5.
                        for (int j = i; j < ordine; j++)
                        {
                            Cella cellavuota = new Cella(colonna.Celle.Count, tabella.TabellaId, "", "Cella_Vuota", colonna.Id, colonna.Celle.Count, "", null, null, 0, j);
                            colonna.Celle.Add(cellavuota);
                        }
                        i = ordine;
                        Cella cella = new Cella(colonna.Celle.Count, tabella.TabellaId, row["Link"].ToString(), row["Tipo"].ToString(), colonna.Id, colonna.Celle.Count, "", row["TipoContenuto"].ToString(), null, 0, Convert.ToInt32(row["Ordine"]));
                        cella.Codice = Convert.ToInt32(row["Codice"]);
                        cella.Id = row["ID"].ToString();
                        cella.TassonomiaId = row["TassonomiaId"].ToString();
                        colonna.Celle.Add(cella);
                        // Row headers are added only while the table has a single data column
                        // besides the row-header column, optionally alongside the total column;
                        // e.g. columns IntestazioneRighe and X give a count of 2.
                        if ((tabella.Colonne.Count == 2 || (tabella.Colonne.Count == 3 && tabella.Colonne["ColonnaLineTotale"] != null)))
                        {
                            contenuto = "";
                            Cella cellaIntestazione = new Cella(colonna.Celle.Count, tabella.TabellaId, row["Link"].ToString(), "Intestazione_Riga", colonna.Id, colonna.Celle.Count, "", "S", contenuto, styleId, Convert.ToInt32(row["Ordine"]));
                            cellaIntestazione.Id = row["Id"].ToString();
                            cellaIntestazione.TassonomiaId = row["TassonomiaId"].ToString();
                            tabella.Colonne["IntestazioneRighe"].Celle.Add(cellaIntestazione);
                            // For a style 3 cell, the row header whose TassonomiaId equals Link
                            // becomes the master and the new header becomes its detail.
                            if (styleId == 3)
                            {
                                var cellaMaster = tabella.Colonne["IntestazioneRighe"].Celle.Find(o => o.TassonomiaId == row["Link"].ToString());
                                if (cellaMaster != null)
                                {
                                    cellaMaster.TipoCella = "Intestazione_Riga_Master";
                                    cellaIntestazione.TipoCella = "Intestazione_Riga_Detail";
                                }
                            }
                        }
                    }
                }
                if (row["Tipo"].ToString() == "Cella-Line")
                {
                    colonna = tabella.Colonne["ColonnaLineTotale"];
                    if (colonna != null)
                    {
                        // Padding happens only while the total column holds just its header: with
                        // Ordine 3, two empty cells are added, each carrying the row's Ordine
                        // rather than the loop index.
                        if (colonna.Celle.Count == 1)
                        {
                            var ordine = Convert.ToInt32(row["Ordine"]);
                            for (int j = 1; j < ordine; j++)
                            {
                                Cella cellavuota = new Cella(colonna.Celle.Count, tabella.TabellaId, "", "Cella_Vuota", colonna.Id, colonna.Celle.Count, "", null, null, 0, Convert.ToInt32(row["Ordine"]));
                                colonna.Celle.Add(cellavuota);
                            }
                        }
                        // The Cella_Line stores the row's Ordine as its formula text.
                        Cella cella = new Cella(colonna.Celle.Count, tabella.TabellaId, "ColonnaLineTotale", "Cella_Line", colonna.Id, colonna.Celle.Count, row["Ordine"].ToString(), row["TipoContenuto"].ToString(), null, 0, Convert.ToInt32(row["Ordine"]));
                        cella.Codice = Convert.ToInt32(row["Codice"]);
                        cella.Id = row["ID"].ToString();
                        cella.TassonomiaId = row["TassonomiaId"].ToString();
                        colonna.Celle.Add(cella);
                    }
                }
                GetInfoProspetto(row["TassonomiaId"].ToString(), tabella);
            }
        }

        /// <summary>
        /// Copies the column at index and each of its cells, field by field, into a new column
        /// appended at the end with the same Id and ColonnaId. Lookups by ColonnaId through the
        /// string indexer still return the first, original column.
        /// </summary>
        public void CloneColumn(Tabella tabella, int index)
        {
            Colonna nuovaColonna = new Colonna(tabella.Colonne[index].Id, tabella.Colonne[index].ColonnaId, tabella.Colonne[index].TipoColonna);
            foreach (Cella cella in tabella.Colonne[index].Celle)
            {
                Cella nuovaCella = new Cella(cella.CellaId, cella.TabellaId, cella.ColonnaId, cella.TipoCella, cella.Colonna, cella.Riga, cella.Formula, cella.TipoContenuto, cella.Contenuto, cella.StileId, cella.Ordine);
                nuovaCella.Codice = cella.Codice;
                nuovaCella.Id = cella.Id;
                nuovaCella.TassonomiaId = cella.TassonomiaId;
                nuovaColonna.Celle.Add(nuovaCella);
            }
            tabella.Colonne.Add(nuovaColonna);
        }

        /// <summary>
        /// Pads every column with blank cells up to the length of the longest one, so columns of 3,
        /// 5 and 4 cells all end with 5. Row-header blanks get type Intestazione_Riga and the
        /// others Cella_Vuota, all with Ordine 0.
        /// </summary>
        public void SetMaxColumn(Tabella tabella)
        {
            int maxColumn = 0;
            foreach (Colonna colonna in tabella.Colonne)
            {
                if (maxColumn < colonna.Celle.Count)
                {
                    maxColumn = colonna.Celle.Count;
                }
            }

            foreach (Colonna colonna in tabella.Colonne)
            {
                for (int j = colonna.Celle.Count; j < maxColumn; j++)
                {
                    Cella cella;
                    if (colonna.ColonnaId == "IntestazioneRighe")
                    {
                        cella = new Cella(colonna.Celle.Count, tabella.TabellaId, "", "Intestazione_Riga", colonna.Id, colonna.Celle.Count, "", null, null, 0, 0);

                    }
                    else
                    {
                        cella = new Cella(colonna.Celle.Count, tabella.TabellaId, "", "Cella_Vuota", colonna.Id, colonna.Celle.Count, "", null, null, 0, 0);

                    }
                    colonna.Celle.Add(cella);
                }
            }

        }
    }

    public class Tabella
    {
        public int Id { get; set; }
        public string TabellaId { get; set; }
        public string Titolo { get; set; }

        public ColonneCollection Colonne { get; set; }

        /// <summary>
        /// Computed on read; assignments are ignored.
        /// </summary>
        public int NumeroColonne
        {
            get
            {
                return Colonne.Count;
            }
            set { }
        }
        /// <summary>
        /// Uses the first column's length, which matches every column once SetMaxColumn has run;
        /// assignments are ignored.
        /// </summary>
        public int NumeroRighe
        {
            get
            {
                if (NumeroColonne > 0)
                    return Colonne[0].Celle.Count;
                else
                    return 0;
            }
            set { }
        }

        public Tabella(int id, string tabellaId, string titolo)
        {
            Id = id;
            TabellaId = tabellaId;
            Titolo = titolo;
            Colonne = new ColonneCollection();
        }
    }

    public class Colonna
    {
        public int Id { get; set; }
        public string ColonnaId { get; set; }
        public string TipoColonna { get; set; }

        public CelleCollection Celle { get; set; }

        public Colonna(int id, string colonnaId, string tipoColonna)
        {
            Id = id;
            ColonnaId = colonnaId;
            TipoColonna = tipoColonna;
            Celle = new CelleCollection();
        }

    }

    /// <summary>
    /// A single grid cell. Colonna holds the owning column's numeric Id and Riga its position
    /// within that column, while the constructor leaves Codice, Id and TassonomiaId unset.
    /// </summary>
    public class Cella
    {
        public int CellaId { get; set; }
        public string TabellaId { get; set; }
        public string ColonnaId { get; set; }
        public string TipoCella { get; set; }
        public int Colonna { get; set; }
        public int Riga { get; set; }
        public string Formula { get; set; }
        public string TipoContenuto { get; set; }
        public object Contenuto { get; set; }
        public int Codice { get; set; }
        public string Id { get; set; }
        public string TassonomiaId { get; set; }

        public int StileId { get; set; }
        public int Ordine { get; set; }

        public Cella(int cellaId, string tabellaId, string colonnaId, string tipoCella, int colonna, int riga, string formula, string tipoContenuto, object contenuto, int stileId,int ordine)
        {
            CellaId = cellaId;
            TabellaId = tabellaId;
            ColonnaId = colonnaId;
            TipoCella = tipoCella;
            Colonna = colonna;
            Riga = riga;
            Formula = formula;
            Contenuto = contenuto;
            TipoContenuto = tipoContenuto;
            StileId = stileId;
            Ordine = ordine;
        }

    }

    public class CelleCollection : List<Cella>
    {
        /// <summary>
        /// Returns the first cell matching table, row and column, or null.
        /// </summary>
        public Cella FindByRC(string tabellaId, int riga, int colonna)
        {
            return this.Find(o => o.TabellaId == tabellaId && o.Riga == riga && o.Colonna == colonna);
        }

        /// <summary>
        /// Both filters return new lists in collection order; an empty list means no match.
        /// </summary>
        public List<Cella> GetListByTabellaId(string tabellaId)
        {
            List<Cella> celle = new List<Cella>();
            foreach (Cella cella in this)
            {
                if (cella.TabellaId == tabellaId)
                {
                    celle.Add(cella);
                }
            }
            return celle;
        }

        public List<Cella> GetListByColonnaId(string colonnaId)
        {
            List<Cella> celle = new List<Cella>();
            foreach (Cella cella in this)
            {
                if (cella.ColonnaId == colonnaId)
                {
                    celle.Add(cella);
                }
            }
            return celle;
        }
    }

    public class ColonneCollection : List<Colonna>
    {
        /// <summary>
        /// Looks up a column by ColonnaId, returning the first match or null; the setter ignores
        /// assignments.
        /// </summary>
        public Colonna this[string colonnaId]
        {
            get { return FindByColonnaId(colonnaId); }
            set { }
        }

        private Colonna FindByColonnaId(string colonnaId)
        {
            return this.Find(o => o.ColonnaId == colonnaId);
        }

        /// <summary>
        /// Skips the row-header column and returns the first data column holding a cell whose
        /// TassonomiaId equals the argument, or null.
        /// </summary>
        public Colonna FindByCellaId(string cellaId)
        {
            foreach (Colonna colonna in this)
            {
                if (colonna.ColonnaId != "IntestazioneRighe")
                {
                    var cella = colonna.Celle.Find(o => o.TassonomiaId == cellaId);
                    if (cella != null)
                    {
                        return colonna;
                    }
                   
                }
            }
            return null;
        }

        /// <summary>
        /// colonnaId must name an existing column, since the lookup result is dereferenced
        /// directly.
        /// </summary>
        public int CountRighe(string colonnaId)
        {
            return FindByColonnaId(colonnaId).Celle.Count;
        }

    }
}
