Imports System.Reflection

<Collection("Archivi")>
Public Class TabelleTests
    Private ReadOnly Db As Archivi

    ''' <summary>
    ''' Classes of the base archives, whose tables only the global database holds.
    ''' </summary>
    Private Shared ReadOnly SoloGlobale() As String = {"Configurazione", "Contatore", "Gruppi", "GruppiMenu", "Menu", "MenuDefs", _
                                                       "Users", "Utenti", "UtentiACL", "UtentiAziende", "UtentiConfigurazioni"}

    ''' <summary>
    ''' Classes whose callers set the values of the markers in their FROM text before reading.
    ''' </summary>
    Private Shared ReadOnly Parametri As New Hashtable From {{"DatiEsterniPerBilancio", 1}, {"DatiExtraPerBilancio", 2}}

    Public Sub New(ByVal Db As Archivi)
        Me.Db = Db
    End Sub

    ''' <summary>
    ''' Every table class of AppDBBaseClass opens its table on the global database and, but for
    ''' the base archives, on a company database: the columns, joins and filters it names are
    ''' there. Each is built with each of its constructors on the connection, with its class name
    ''' as table name and empty values.
    ''' </summary>
    <Fact>
    Public Sub OgniClasse_ApreLaSuaTabella()
        Dim Errori As New ArrayList
        For Each Tipo As Type In GetType(AppDBBaseClass.Utenti).Assembly.GetTypes()
            If Tipo.IsPublic AndAlso Not Tipo.IsAbstract AndAlso Tipo.IsSubclassOf(GetType(AppDbTable)) Then
                For Each Costruttore As ConstructorInfo In Tipo.GetConstructors()
                    Dim Nomi As New ArrayList
                    For Each P As ParameterInfo In Costruttore.GetParameters()
                        Nomi.Add(P.Name)
                    Next
                    ' Only constructors on a connection; a query of the caller's own (CmdText)
                    ' names no table of the class; the companies of a user (UserID) are read
                    ' through the base archives.
                    If Nomi.Count = 0 OrElse Not Costruttore.GetParameters()(0).ParameterType.Name.StartsWith("AppDbConnection") Then Continue For
                    If Nomi.Contains("CmdText") Then Continue For
                    Dim Database() As AppDbConnection = {Db.Globale, Db.Azienda}
                    If Array.IndexOf(SoloGlobale, Tipo.Name) >= 0 OrElse Nomi.Contains("UserID") Then Database = New AppDbConnection() {Db.Globale}
                    For Each Conn As AppDbConnection In Database
                        Try
                            Apri(Tipo, Costruttore, Conn)
                        Catch ex As Exception
                            If TypeOf ex Is TargetInvocationException Then ex = ex.InnerException
                            Errori.Add(Tipo.Name & Mid(Costruttore.ToString, 11) & " (" & Conn.Database & "): " & ex.Message)
                        End Try
                    Next
                Next
            End If
        Next
        Assert.True(Errori.Count = 0, Join(Errori.ToArray, vbLf))
    End Sub

    Private Shared Sub Apri(ByVal Tipo As Type, ByVal Costruttore As ConstructorInfo, ByVal Conn As AppDbConnection)
        Dim Argomenti As New ArrayList
        For Each P As ParameterInfo In Costruttore.GetParameters()
            Dim T As Type = IIf(P.ParameterType.IsByRef, P.ParameterType.GetElementType, P.ParameterType)
            If T Is GetType(AppDbConnection) Then
                Argomenti.Add(Conn)
            ElseIf T Is GetType(String) Then
                Argomenti.Add(IIf(P.Name = "Name", Tipo.Name, ""))
            Else
                Argomenti.Add(Activator.CreateInstance(T))
            End If
        Next
        Dim Tabella As AppDbTable = Costruttore.Invoke(Argomenti.ToArray)
        For i As Integer = 0 To CInt(Parametri(Tipo.Name)) - 1
            Tabella.Param(i) = 0
        Next
        Tabella.GetTable()
    End Sub
End Class
