' Builds an XBRL instance document from balance-sheet DataTables and saves it to a file. The
' caller sets the public namespaces, prefixes, period labels, dates, tables and ids, then calls
' createXBRL. createXBRL clears the shared XmlDocument and adds, in order, the schemaRef, four
' contexts (instant and duration for periods A and B), three units, the registry facts, the
' account facts for both periods and, if enabled, the note facts. Every private helper creates its
' nodes in the same doc field so they can be appended to its root. GetColonnaTLine follows Link
' chains to find a cell's enclosing "Colonna-Line" group, and AddChild keeps same-named facts next
' to each other inside that group.
Imports System.Xml
Imports Ionic.Zip


Namespace AppBase
Public Class xbrl
    ''' <summary>
    ''' Shared by all helpers, because a node can only be appended to the document that created it.
    ''' createXBRL clears it at the start of each call, so one instance can write several files.
    ''' </summary>
    Private doc As XmlDocument = New XmlDocument
    Private xbrl_FileName As String
    ''' <summary>
    ''' ns_xbrli below holds the same URI, so the default namespace and the xbrli prefix both
    ''' resolve to the instance namespace, and measures such as "xbrli:shares" resolve.
    ''' </summary>
    Public ns_xbrl As String = "http://www.xbrl.org/2003/instance"
    Public ns_link As String = "http://www.xbrl.org/2003/linkbase"
    Public ns_xlink As String = "http://www.w3.org/1999/xlink"
    Public ns_xlink_linkbase As String = "http://www.w3.org/1999/xlink/properties/linkbase"
    Public ns_xbrli As String = "http://www.xbrl.org/2003/instance"
    ''' <summary>
    ''' These URIs are bound on the root to the prefixes in TassonomiaBilancio,
    ''' TassonomiaBilancioTipo and TassonomiaUnit. ns_itcc_bilancio is the namespace of every fact
    ''' element.
    ''' </summary>
    Public ns_itcc_bilancio As String
    Public ns_itcc_bilancio_tipo As String
    Public ns_unit As String

    Public xsd_FileName As String
    Public TassonomiaBilancio As String
    Public TassonomiaBilancioTipo As String
    Public TassonomiaUnit As String

    ''' <summary>
    ''' Labels used to build context ids: a label "X" gives "i_X" for the instant context and "d_X"
    ''' for the duration context.
    ''' </summary>
    Public period_A As String
    Public period_B As String
    ''' <summary>
    ''' Written verbatim as context dates. The instant context of each period uses its AData value,
    ''' and the duration context runs from DaData to AData.
    ''' </summary>
    Public DaData_A As String
    Public AData_A As String
    Public DaData_B As String
    Public AData_B As String

    ''' <summary>
    ''' Derived from period_A and period_B at the start of createXBRL. Facts refer to these ids
    ''' through contextRef.
    ''' </summary>
    Private i_period_A As String
    Private i_period_B As String
    Private d_period_A As String
    Private d_period_B As String


    ''' <summary>
    ''' Looked up by TassonomiaID. Its TipoContenuto ("M" = numeric) and TipoPeriodo ("i" = instant)
    ''' decide how each fact is written.
    ''' </summary>
    Public TassonomieRighe As DataTable
    ''' <summary>
    ''' Rows need ContoEsterno, Importo/ImportoSD and Decimali/DecimaliSD. The note section also
    ''' searches them to skip concepts that already have a non-zero amount.
    ''' </summary>
    Public RigheConti_A As DataTable
    Public RigheConti_B As DataTable
    ''' <summary>
    ''' Each non-empty column becomes one fact in the period A instant context.
    ''' </summary>
    Public DatiAnagrafici As DataRow

    ''' <summary>
    ''' Note taxonomy rows carry ID, TassonomiaID, Tipo, TipoContenuto, TipoPeriodo and Link. Link
    ''' chains are walked by GetColonnaTLine.
    ''' </summary>
    Public TassonomieRigheNI As DataTable
    ''' <summary>
    ''' Note content rows carry ID, TassonomiaID, Contenuto, PeriodoRiferimento, Link and Colonna.
    ''' </summary>
    Public RigheNI As DataTable

    ''' <summary>
    ''' Written as the identifier text in every context.
    ''' </summary>
    Public AziendaId As String
    ''' <summary>
    ''' Used both as the monetary unit id and, uppercased, as its measure: "abc" gives a measure
    ''' "&lt;TassonomiaUnit&gt;:ABC".
    ''' </summary>
    Public UnitId As String
    ''' <summary>
    ''' The note section passes the literals "shares" and "pure" as unitRef, so these ids must keep
    ''' those values for the refs to resolve.
    ''' </summary>
    Public SharesId As String = "shares"
    Public PureId As String = "pure"

    ''' <summary>
    ''' When True, every amount and decimals column is read with the "SD" suffix, for example
    ''' ImportoSD instead of Importo.
    ''' </summary>
    Public SecondaDivisa As Boolean = False
    ''' <summary>
    ''' Fallback decimals for account rows whose own value is DBNull or negative, and the decimals
    ''' used for numeric registry facts.
    ''' </summary>
    Public Decimali As Integer
    Public NotaIntegrtiva As Boolean

    ''' <summary>
    ''' Builds the whole instance in memory, then writes it to FileName, replacing any existing
    ''' file.
    ''' </summary>
    Public Sub createXBRL(ByVal FileName As String)


        xbrl_FileName = FileName
        i_period_A = "i_" & period_A
        i_period_B = "i_" & period_B
        d_period_A = "d_" & period_A
        d_period_B = "d_" & period_B
        ' Clears any tree left from an earlier call before the new root is built.
        doc.RemoveAll()

        ' creo il body
        Dim elem As XmlElement = doc.CreateElement("xbrl", ns_xbrl)
        ' The declaration is only inserted at the end, because InsertBefore needs elem to already
        ' be a child of doc.
        Dim dec As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        ' Namespace declarations are set as plain attributes so every prefix is declared on the
        ' root element.
        elem.SetAttribute("xmlns", ns_xbrl)
        elem.SetAttribute("xmlns:link", ns_link)
        elem.SetAttribute("xmlns:xlink", ns_xlink)
        elem.SetAttribute("xmlns:xbrli", ns_xbrli)
        elem.SetAttribute("xmlns:" & TassonomiaBilancio, ns_itcc_bilancio)
        elem.SetAttribute("xmlns:" & TassonomiaBilancioTipo, ns_itcc_bilancio_tipo)
        elem.SetAttribute("xmlns:" & TassonomiaUnit, ns_unit)

        ' The schemaRef uses xlink attributes and points to xsd_FileName, the taxonomy schema that
        ' the facts are validated against.
        Dim el_Ref As XmlElement = doc.CreateElement("link", "schemaRef", ns_link)
        el_Ref.SetAttribute("type", ns_xlink, "simple")
        el_Ref.SetAttribute("arcrole", ns_xlink, ns_xlink_linkbase)
        el_Ref.SetAttribute("href", ns_xlink, xsd_FileName)
        elem.AppendChild(el_Ref)

        ' context utilizzati
        elem.AppendChild(GetContextInstant(TassonomiaBilancioTipo, ns_itcc_bilancio_tipo, i_period_B, "http://www.infocamere.it", AziendaId, AData_B, "Depositato"))
        ' Together with the line above, this yields four contexts. Every fact below must reference
        ' one of these four ids.
        elem.AppendChild(GetContextDuration(TassonomiaBilancioTipo, ns_itcc_bilancio_tipo, d_period_B, "http://www.infocamere.it", AziendaId, DaData_B, AData_B, "Depositato"))
        elem.AppendChild(GetContextInstant(TassonomiaBilancioTipo, ns_itcc_bilancio_tipo, i_period_A, "http://www.infocamere.it", AziendaId, AData_A, "Depositato"))
        elem.AppendChild(GetContextDuration(TassonomiaBilancioTipo, ns_itcc_bilancio_tipo, d_period_A, "http://www.infocamere.it", AziendaId, DaData_A, AData_A, "Depositato"))

        'unità di misura utilizzate
        elem.AppendChild(GetUnit(UnitId, TassonomiaUnit & ":" & UnitId.ToUpper))
        ' Shares and pure measures use the xbrli prefix, which is bound on the root to the
        ' instance namespace.
        elem.AppendChild(GetUnit(SharesId, "xbrli:shares"))
        elem.AppendChild(GetUnit(PureId, "xbrli:pure"))

        ' Appending "" turns DBNull into an empty string, so null and empty columns are skipped
        ' alike. Columns missing from TassonomieRighe produce no fact.
        If Not DatiAnagrafici Is Nothing Then
            For Each col As DataColumn In DatiAnagrafici.Table.Columns
                If DatiAnagrafici(col) & "" <> "" Then
                    Dim elemName As String
                    ' "itcc-ci_" is eight characters long, so Substring(8) leaves the local name:
                    ' "itcc-ci_Foo" gives "Foo".
                    If col.ColumnName.StartsWith("itcc-ci_") Then
                        elemName = col.ColumnName.Substring(8)
                    Else
                        elemName = col.ColumnName
                    End If
                    Dim righeTass() As DataRow = TassonomieRighe.Select("TassonomiaID = '" & col.ColumnName & "'")
                    If righeTass.Length > 0 Then
                        If righeTass(0)("TipoContenuto") = "M" Then
                            elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, i_period_A, UnitId, Decimali, DatiAnagrafici(col.ColumnName)))
                        Else
                            Dim valueAlfa As String = DatiAnagrafici(col.ColumnName)
                            elem.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, i_period_A, valueAlfa))
                        End If
                    End If
                End If
            Next
        End If

        'creo i fatti delle voci di bilancio
        For Each rigaConto As DataRow In RigheConti_A.Rows
            ' Period A account rows are skipped when their concept is not in the taxonomy or their
            ' amount is zero. TipoPeriodo "i" picks the instant context; any other value picks the
            ' duration context.
            Dim elemName As String
            If rigaConto("ContoEsterno").ToString.StartsWith("itcc-ci_") Then
                elemName = rigaConto("ContoEsterno").ToString.Substring(8)
            Else
                elemName = rigaConto("ContoEsterno").ToString
            End If
            Dim righeTass() As DataRow = TassonomieRighe.Select("TassonomiaID = '" & rigaConto("ContoEsterno").ToString & "'")
            ' Decimals example: with SecondaDivisa True, a DecimaliSD of DBNull or -1 falls back
            ' to Decimali, while a DecimaliSD of 0 is used as 0. OrElse keeps the "< 0" test from
            ' running on DBNull.
            If righeTass.Length > 0 AndAlso ((rigaConto("Importo" & IIf(SecondaDivisa, "SD", "")) <> 0)) Then
                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", i_period_A, d_period_A), UnitId, IIf(IsDBNull(rigaConto("Decimali" & IIf(SecondaDivisa, "SD", ""))) OrElse rigaConto("Decimali" & IIf(SecondaDivisa, "SD", "")) < 0, Decimali, rigaConto("Decimali" & IIf(SecondaDivisa, "SD", ""))), rigaConto("Importo" & IIf(SecondaDivisa, "SD", ""))))
            End If
        Next
        ' Same rules as the period A loop, but against the period B contexts.
        For Each rigaConto As DataRow In RigheConti_B.Rows
            Dim elemName As String
            If rigaConto("ContoEsterno").ToString.StartsWith("itcc-ci_") Then
                elemName = rigaConto("ContoEsterno").ToString.Substring(8)
            Else
                elemName = rigaConto("ContoEsterno").ToString
            End If
            Dim righeTass() As DataRow = TassonomieRighe.Select("TassonomiaID = '" & rigaConto("ContoEsterno").ToString & "'")
            If righeTass.Length > 0 AndAlso ((rigaConto("Importo" & IIf(SecondaDivisa, "SD", "")) <> 0)) Then
                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", i_period_B, d_period_B), UnitId, IIf(IsDBNull(rigaConto("Decimali" & IIf(SecondaDivisa, "SD", ""))) OrElse rigaConto("Decimali" & IIf(SecondaDivisa, "SD", "")) < 0, Decimali, rigaConto("Decimali" & IIf(SecondaDivisa, "SD", ""))), rigaConto("Importo" & IIf(SecondaDivisa, "SD", ""))))
            End If
        Next

        If NotaIntegrtiva Then
            ' htElementi maps "<Colonna-Line id>_<Colonna>" to a group element, so all cells of
            ' the same column share one parent. htPeriodoRef records which concept/period pairs
            ' were already written.
            Dim htElementi As Hashtable = New Hashtable
            Dim htPeriodoRef As Hashtable = New Hashtable
            ' creo i fatti delle voci di bilancio
            For Each rigaConto As DataRow In RigheNI.Rows
                ' Strips the first eight characters unconditionally, so every note TassonomiaID is
                ' expected to carry the prefix.
                Dim elemName As String = rigaConto("TassonomiaID").ToString.Substring(8)
                Dim tipoPeriodo As String
                Dim scope As String
                ' Matches on both ID and TassonomiaID, so a content row pairs with its exact
                ' taxonomy row.
                Dim righeTass() As DataRow = TassonomieRigheNI.Select("ID = " & rigaConto("ID").ToString & " AND TassonomiaID = '" & rigaConto("TassonomiaID") & "'")
                If righeTass.Length > 0 Then
                    ' Numeric zeros are dropped, just like zero account amounts.
                    If IsNumeric(rigaConto("Contenuto")) AndAlso Convert.ToDecimal(rigaConto("Contenuto").ToString) = 0 Then
                        Continue For
                    End If
                    ' PeriodoRiferimento "0" selects period A; any other value, including empty,
                    ' selects period B. A concept whose account row already has a non-zero amount
                    ' is skipped, so the same fact is not written twice.
                    If rigaConto("PeriodoRiferimento") & "" = "0" Then
                        Dim rigaImporto() As DataRow = RigheConti_A.Select("ContoEsterno = '" & rigaConto("TassonomiaID") & "'")
                        If rigaImporto.Length > 0 AndAlso (rigaImporto(0)("Importo" & IIf(SecondaDivisa, "SD", "")) <> 0) Then
                            Continue For
                        End If
                        ' tipoPeriodo holds the instant id and scope the duration id. Each fact
                        ' picks one of them by its TipoPeriodo.
                        tipoPeriodo = i_period_A
                        scope = d_period_A
                    Else
                        Dim rigaImporto() As DataRow = RigheConti_B.Select("ContoEsterno = '" & rigaConto("TassonomiaID") & "'")
                        If rigaImporto.Length > 0 AndAlso (rigaImporto(0)("Importo" & IIf(SecondaDivisa, "SD", "")) <> 0) Then
                            Continue For
                        End If
                        tipoPeriodo = i_period_B
                        scope = d_period_B
                    End If
                    ' Empty when no "Colonna-Line" ancestor is reachable through Link.
                    Dim elemLink As String = GetColonnaTLine(rigaConto("Link"))
                    Dim ColonnaLinkElemento As String = GetColonnaTLine(rigaConto("Link")) & "_" & rigaConto("Colonna").ToString
                    Dim elmTLine As XmlElement
                    If elemLink = "itcc-ci_AzioniEmesseSocietaCategorie" Then
                        elemLink = "itcc-ci_AzioniEmesseSocietaCategorie"
                    End If
                    ' Only "Cella" rows with a group skip this check. Every other row is written
                    ' once per TassonomiaID and PeriodoRiferimento, and later rows with the same
                    ' pair are dropped.
                    If righeTass(0)("Tipo") = "Cella" And (elemLink <> "") Then
                    Else
                        If htPeriodoRef.Contains(rigaConto("TassonomiaID").ToString & "_" & rigaConto("PeriodoRiferimento").ToString) Then
                            Continue For
                        End If
                        htPeriodoRef.Add(rigaConto("TassonomiaID").ToString & "_" & rigaConto("PeriodoRiferimento").ToString, righeTass(0)("TipoPeriodo").ToString)
                    End If
                    ' Linked cells go inside a group element named after the Colonna-Line concept
                    ' without its prefix. The group is reused through htElementi.
                    If righeTass(0)("Tipo") = "Cella" And (elemLink <> "") Then
                        If htElementi.Contains(ColonnaLinkElemento) Then
                            elmTLine = htElementi(ColonnaLinkElemento)
                        Else
                            elmTLine = doc.CreateElement(TassonomiaBilancio, elemLink.Substring(8), ns_itcc_bilancio)
                            htElementi.Add(ColonnaLinkElemento, elmTLine)
                        End If
                        ' String.Contains("") is True, so an empty TipoContenuto also counts as
                        ' numeric here. "Q" uses the shares unit with 0 decimals, "P" divides by
                        ' 100 and uses pure with 2 decimals (25 becomes "0.2500"), and anything
                        ' else uses UnitId with 0 decimals.
                        If IsNumeric(rigaConto("Contenuto")) And "MNQP".Contains(righeTass(0)("TipoContenuto").ToString) Then
                            If righeTass(0)("TipoContenuto").ToString.ToUpper = "Q" Then
                                AddChild(elmTLine, GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), "shares", 0, rigaConto("Contenuto")))
                                ' AppendChild moves a node that is already in the tree, so each
                                ' group appears once, at the position of its most recently added
                                ' cell.
                                elem.AppendChild(elmTLine)
                            ElseIf righeTass(0)("TipoContenuto").ToString.ToUpper = "P" Then
                                Dim importoIn100 As Decimal = Convert.ToDecimal(rigaConto("Contenuto").ToString) / 100
                                AddChild(elmTLine, GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), "pure", 2, importoIn100))
                                elem.AppendChild(elmTLine)
                            Else
                                AddChild(elmTLine, GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), UnitId, 0, rigaConto("Contenuto")))
                                elem.AppendChild(elmTLine)
                            End If
                        ElseIf IsDate(rigaConto("Contenuto")) And righeTass(0)("TipoContenuto").ToString.ToUpper = "D" Then
                            elmTLine.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), CDate(rigaConto("Contenuto").ToString).ToString("yyyy-MM-dd")))
                            elem.AppendChild(elmTLine)
                        Else
                            elmTLine.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), rigaConto("Contenuto")))
                            elem.AppendChild(elmTLine)
                        End If
                    ElseIf righeTass(0)("Tipo") = "Cella-Line" And (elemLink <> "") Then
                        If IsNumeric(rigaConto("Contenuto")) And "MNQP".Contains(righeTass(0)("TipoContenuto").ToString) Then
                            If righeTass(0)("TipoContenuto").ToString.ToUpper = "Q" Then
                                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), "shares", 0, rigaConto("Contenuto")))
                            ElseIf righeTass(0)("TipoContenuto").ToString.ToUpper = "P" Then
                                Dim importoIn100 As Decimal = Convert.ToDecimal(rigaConto("Contenuto").ToString) / 100
                                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), "pure", 2, importoIn100))
                            Else
                                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), UnitId, 0, rigaConto("Contenuto")))
                            End If
                        ElseIf IsDate(rigaConto("Contenuto")) And righeTass(0)("TipoContenuto").ToString.ToUpper = "D" Then
                            elem.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), CDate(rigaConto("Contenuto").ToString).ToString("yyyy-MM-dd")))
                        Else
                            elem.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), rigaConto("Contenuto")))
                        End If
                    ElseIf righeTass(0)("Tipo") = "Cella" And (elemLink = "") Then
                        If IsNumeric(rigaConto("Contenuto")) And "MNQP".Contains(righeTass(0)("TipoContenuto").ToString) Then
                            If righeTass(0)("TipoContenuto").ToString.ToUpper = "Q" Then
                                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), "shares", 0, rigaConto("Contenuto")))
                            ElseIf righeTass(0)("TipoContenuto").ToString.ToUpper = "P" Then
                                Dim importoIn100 As Decimal = Convert.ToDecimal(rigaConto("Contenuto").ToString) / 100
                                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), "pure", 2, importoIn100))
                            Else
                                elem.AppendChild(GetVoceBilancio(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), UnitId, 0, rigaConto("Contenuto")))
                            End If
                        ElseIf IsDate(rigaConto("Contenuto")) And righeTass(0)("TipoContenuto").ToString.ToUpper = "D" Then
                            elem.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), CDate(rigaConto("Contenuto").ToString).ToString("yyyy-MM-dd")))
                        Else
                            elem.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), rigaConto("Contenuto")))
                        End If
                    Else
                        ' tipo Voce o dati anagrafici
                        elem.AppendChild(GetVoceAnagrafica(TassonomiaBilancio, elemName, IIf(righeTass(0)("TipoPeriodo") = "i", tipoPeriodo, scope), rigaConto("Contenuto")))
                    End If
                End If
            Next
        End If

        ' The root is attached first so the declaration can then be placed before it, and the file
        ' is saved.
        doc.AppendChild(elem)
        doc.InsertBefore(dec, elem)
        doc.Save(xbrl_FileName)
    End Sub

    ''' <summary>
    ''' decimals is a String, so "= 0" converts it for a numeric comparison. value is parsed with
    ''' the current culture. 0 rounds to an integer (1234.56 gives "1235"). Any other value always
    ''' gives four decimals whatever decimals holds, and a comma separator becomes a dot (0,25 gives
    ''' "0.2500").
    ''' </summary>
    Private Function GetVoceBilancio(ByVal prefisso As String, ByVal tassonomiaID As String, ByVal contextRef As String, ByVal unitRef As String, ByVal decimals As String, ByVal value As Object) As XmlElement
        Dim deci As String
        Dim el2 As XmlElement = doc.CreateElement(prefisso, tassonomiaID, ns_itcc_bilancio)
        el2.SetAttribute("contextRef", contextRef)
        el2.SetAttribute("unitRef", unitRef)
        el2.SetAttribute("decimals", decimals)
        If decimals = 0 Then
            deci = Decimal.Parse(value).ToString("#0")
        Else
            Dim zeri As String = "".PadRight(4, "0"c)
            deci = Decimal.Parse(value).ToString("0." & zeri).Replace(",", ".")
        End If
        el2.AppendChild(doc.CreateTextNode(deci))

        Return el2
    End Function

    ''' <summary>
    ''' Creates a non-numeric fact, which carries only contextRef and no unit or decimals.
    ''' </summary>
    Private Function GetVoceAnagrafica(ByVal prefisso As String, ByVal tassonomiaID As String, ByVal contextRef As String, ByVal value As String) As XmlElement
        Dim el2 As XmlElement = doc.CreateElement(prefisso, tassonomiaID, ns_itcc_bilancio)
        el2.SetAttribute("contextRef", contextRef)
        el2.AppendChild(doc.CreateTextNode(value))
        Return el2
    End Function

    ''' <summary>
    ''' Builds a unit with a single measure. Value must be a prefixed QName whose prefix is declared
    ''' on the root.
    ''' </summary>
    Private Function GetUnit(ByVal unitId As String, ByVal Value As String) As XmlElement
        Dim el_unit As XmlElement = doc.CreateElement("unit", ns_xbrl)
        el_unit.SetAttribute("id", unitId)

        Dim e As XmlElement
        e = doc.CreateElement("measure", ns_xbrl)
        e.AppendChild(doc.CreateTextNode(Value))

        el_unit.AppendChild(e)

        Return el_unit
    End Function

    ''' <summary>
    ''' Builds the context as entity identifier, then instant period, then scenario, the order the
    ''' XBRL schema expects.
    ''' </summary>
    Private Function GetContextInstant(ByVal Prefisso As String, ByVal nameSpaceURI As String, ByVal id As String, ByVal scheme As String, ByVal schemeText As String, ByVal instantText As String, ByVal scenarioText As String) As XmlElement
        Dim el_context As XmlElement = doc.CreateElement("context", ns_xbrl)
        el_context.SetAttribute("id", id)

        Dim el_ent As XmlElement = doc.CreateElement("entity", ns_xbrl)
        Dim el_ident As XmlElement = doc.CreateElement("identifier", ns_xbrl)
        el_ident.SetAttribute("scheme", scheme)
        el_ident.AppendChild(doc.CreateTextNode(schemeText))
        el_ent.AppendChild(el_ident)
        el_context.AppendChild(el_ent)

        Dim el_per As XmlElement = doc.CreateElement("period", ns_xbrl)
        Dim el_per_inst As XmlElement = doc.CreateElement("instant", ns_xbrl)
        el_per_inst.AppendChild(doc.CreateTextNode(instantText))
        el_per.AppendChild(el_per_inst)
        el_context.AppendChild(el_per)


        el_context.AppendChild(GetScenario(Prefisso, nameSpaceURI, scenarioText))

        Return el_context
    End Function

    ''' <summary>
    ''' Same as the instant version, except the period holds startDate followed by endDate.
    ''' </summary>
    Private Function GetContextDuration(ByVal Prefisso As String, ByVal nameSpaceURI As String, ByVal id As String, ByVal scheme As String, ByVal schemeText As String, ByVal startDateText As String, ByVal endDateText As String, ByVal scenarioText As String) As XmlElement
        Dim el_context As XmlElement = doc.CreateElement("context", ns_xbrl)
        el_context.SetAttribute("id", id)

        Dim el_ent As XmlElement = doc.CreateElement("entity", ns_xbrl)
        Dim el_ident As XmlElement = doc.CreateElement("identifier", ns_xbrl)
        el_ident.SetAttribute("scheme", scheme)
        el_ident.AppendChild(doc.CreateTextNode(schemeText))
        el_ent.AppendChild(el_ident)
        el_context.AppendChild(el_ent)

        Dim el_per As XmlElement = doc.CreateElement("period", ns_xbrl)
        Dim el_per_sd As XmlElement = doc.CreateElement("startDate", ns_xbrl)
        Dim el_per_ed As XmlElement
        el_per_sd.AppendChild(doc.CreateTextNode(startDateText))
        el_per.AppendChild(el_per_sd)
        el_per_ed = doc.CreateElement("endDate", ns_xbrl)
        el_per_ed.AppendChild(doc.CreateTextNode(endDateText))
        el_per.AppendChild(el_per_ed)
        el_context.AppendChild(el_per)

        el_context.AppendChild(GetScenario(Prefisso, nameSpaceURI, scenarioText))

        Return el_context
    End Function
    ''' <summary>
    ''' The scenario holds a single "scen" element in the given namespace, containing Value as its
    ''' text.
    ''' </summary>
    Private Function GetScenario(ByVal Prefisso As String, ByVal nameSpaceURI As String, ByVal Value As String) As XmlElement
        Dim el_scen As XmlElement = doc.CreateElement("scenario", ns_xbrl)

        Dim el_scen_val As XmlElement = doc.CreateElement(Prefisso, "scen", nameSpaceURI)
        el_scen_val.AppendChild(doc.CreateTextNode(Value))
        el_scen.AppendChild(el_scen_val)
        Return el_scen
    End Function
    ''' <summary>
    ''' Recursively follows Link through TassonomieRigheNI. For example, a cell links to a "Colonna"
    ''' row, which links to a "Colonna-Line" row, whose TassonomiaID is returned. A missing row ends
    ''' the walk with "".
    ''' </summary>
    Private Function GetColonnaTLine(ByVal LinkTassonomiaID As String) As String
        Dim rig() As DataRow = TassonomieRigheNI.Select("TassonomiaID = '" & LinkTassonomiaID & "'")
        If rig.Length > 0 Then
            If rig(0)("Tipo") = "Colonna-Line" Then
                Return rig(0)("TassonomiaID")
            Else
                Return GetColonnaTLine(rig(0)("Link"))
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Inserts after the first child with the same name, otherwise appends. With children [A, B],
    ''' adding A2 gives [A, A2, B], and a later A3 gives [A, A3, A2, B].
    ''' </summary>
    Private Function AddChild(ByVal refChild As XmlElement, ByVal newChild As XmlElement) As XmlElement
        For i As Integer = 0 To refChild.ChildNodes.Count - 1
            If refChild.ChildNodes(i).Name = newChild.Name Then
                refChild.InsertAfter(newChild, refChild.ChildNodes(i))
                Return refChild
            End If
        Next
        refChild.AppendChild(newChild)
        Return refChild
    End Function

End Class
End Namespace
