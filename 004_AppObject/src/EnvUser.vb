' Gathers the logged-in user's state for one application. Identity, group and menu are read
' through EnvLogin. GetUserConfig loads the saved holding, company, periods, months and years from
' UtentiConfigurazioni into the shared EnvHolding, EnvAziende and EnvPeriodi objects and into
' local arrays. SetUserConfig writes the current values of those objects back. GetAziendeGestite
' keeps the companies the user can read in UserAziende.
Imports AppDB, AppDBBaseClass

Public Class EnvUser
    Private prvEnvConn As EnvConn
    Private prvEnvHolding As EnvHolding
    Private prvEnvAziende As EnvAziende
    Private prvEnvPeriodi As EnvPeriodi
    Private prvEnvLogin As EnvLogin

    ''' <summary>
    ''' Slots 0 to 2 hold the values for periods A to C. The arrays get five slots from the
    ''' constructors that take arguments.
    ''' </summary>
    Private prvMese() As Integer
    Private prvEsercizio() As Integer
    Private prvAziendeGestite() As DataRow

    Public Sub New(ByRef EnvConn As EnvConn, ByRef EnvAziende As EnvAziende, _
                        ByRef EnvPeriodi As EnvPeriodi, ByRef EnvLogin As EnvLogin)
        prvEnvConn = EnvConn
        prvEnvAziende = EnvAziende
        prvEnvPeriodi = EnvPeriodi
        prvEnvLogin = EnvLogin

        ReDim prvMese(4)
        ReDim prvEsercizio(4)
    End Sub

    Public Sub New(ByRef EnvConn As EnvConn, ByRef EnvAziende As EnvAziende, ByRef EnvHolding As EnvHolding, _
                        ByRef EnvPeriodi As EnvPeriodi, ByRef EnvLogin As EnvLogin)
        prvEnvConn = EnvConn
        prvEnvHolding = EnvHolding
        prvEnvAziende = EnvAziende
        prvEnvPeriodi = EnvPeriodi
        prvEnvLogin = EnvLogin

        ReDim prvMese(4)
        ReDim prvEsercizio(4)
    End Sub

    ''' <summary>
    ''' Leaves every reference and array unset, so the properties and the load and save methods need
    ''' one of the other constructors.
    ''' </summary>
    Public Sub New()
    End Sub

    Public ReadOnly Property UserID() As Integer
        Get
            Return prvEnvLogin.LoginState
        End Get
    End Property

    Public ReadOnly Property UserMenu() As Integer
        Get
            Return prvEnvLogin.UserMenu
        End Get
    End Property

    Public ReadOnly Property UserGroup() As UserGroup
        Get
            Return prvEnvLogin.UserGroup
        End Get
    End Property

    Public ReadOnly Property UserArea() As Boolean
        Get
            Return prvEnvLogin.UserArea
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return prvEnvLogin.UserName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return prvEnvLogin.Password
        End Get
    End Property

    ' Aziende a cui l'utente ha accesso in lettura
    Public ReadOnly Property UserAziende() As DataRow()
        Get
            Return prvAziendeGestite
        End Get
    End Property

    ' Numeri esercizio relativi ai contatori
    Default Public Property EsercizioConfig(ByVal Periodo As String) As Integer
        Get
            If Periodo.ToUpper = "A" _
            Or Periodo.ToUpper = "B" _
            Or Periodo.ToUpper = "C" Then
                ' The letter is mapped to its slot through its character code: "b" becomes "B",
                ' Asc gives 66 and 66 - 65 = 1. Any other string, including "AB", returns -1.
                Return prvEsercizio(Asc(Periodo.ToUpper) - 65)
            Else
                Return -1
            End If
        End Get
        Set(ByVal Value As Integer)
            If Periodo.ToUpper = "A" _
            Or Periodo.ToUpper = "B" _
            Or Periodo.ToUpper = "C" Then
                prvEsercizio(Asc(Periodo.ToUpper) - 65) = Value
            Else
                ' Letters outside A to C have no slot; the getter returns -1 for them.
                Exit Property
            End If
        End Set
    End Property

    Public Property MeseConfig(ByVal Periodo As String) As Integer
        Get
            If Periodo.ToUpper = "A" _
            Or Periodo.ToUpper = "B" _
            Or Periodo.ToUpper = "C" Then
                Return prvMese(Asc(Periodo.ToUpper) - 65)
            Else
                Return -1
            End If
        End Get
        Set(ByVal Value As Integer)
            If Periodo.ToUpper = "A" _
            Or Periodo.ToUpper = "B" _
            Or Periodo.ToUpper = "C" Then
                prvMese(Asc(Periodo.ToUpper) - 65) = Value
            Else
                ' Letters outside A to C have no slot; the getter returns -1 for them.
                Exit Property
            End If
        End Set
    End Property

    ''' <summary>
    ''' The configuration is looked up by application and user. The consolidated application also
    ''' restores the holding, which needs prvEnvHolding from the five-argument constructor.
    ''' </summary>
    Public Function GetUserConfig(ByVal CodApp As Integer, ByVal UserID As Integer)
        Dim UtentiConf As New UtentiConfigurazioni(prvEnvConn.Conn, "UtentiConfigurazioni", CodApp, UserID)

        UtentiConf.GetTable()

        ' With a saved row, each shared object is set from its columns. With none, every period,
        ' the company and the local month and year slots are set to -1.
        If UtentiConf.RecordCount > 0 Then
            If CodApp = EnvCodApp.APP_CONSOLIDATO Then
                prvEnvHolding.SetHolding(UtentiConf("HoldingID"))
            End If

            prvEnvAziende.SetAzienda(UtentiConf("AziendaID"))

            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, UtentiConf("PeriodoA"))
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, UtentiConf("PeriodoB"))
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, UtentiConf("PeriodoC"))
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoD, UtentiConf("PeriodoD"))
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoE, UtentiConf("PeriodoE"))

            prvMese(0) = UtentiConf("MeseA")
            prvEsercizio(0) = UtentiConf("EsercizioA")

            prvMese(1) = UtentiConf("MeseB")
            prvEsercizio(1) = UtentiConf("EsercizioB")

            prvMese(2) = UtentiConf("MeseC")
            prvEsercizio(2) = UtentiConf("EsercizioC")
        Else
            If CodApp = EnvCodApp.APP_CONSOLIDATO Then
                prvEnvHolding.SetHolding(-1)
            End If
            prvEnvAziende.SetAzienda(-1)

            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, -1)
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, -1)
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, -1)
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoD, -1)
            prvEnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoE, -1)

            prvMese(0) = -1
            prvEsercizio(0) = -1

            prvMese(1) = -1
            prvEsercizio(1) = -1

            prvMese(2) = -1
            prvEsercizio(2) = -1

        End If

        UtentiConf.Dispose()
        UtentiConf = Nothing
    End Function

    Public Function GetAziendeGestite(ByVal UserID As Integer)
        Dim MyAziende As Aziende

        ' Administrators get the Aziende list built without a user number, while any other group
        ' gets the list built for UserID.
        If prvEnvLogin.UserGroup = UserGroup.Administrators Then
            MyAziende = New Aziende(prvEnvConn.Conn, "Aziende")
        Else
            MyAziende = New Aziende(prvEnvConn.Conn, "Aziende", UserID)
        End If

        MyAziende.GetTable()

        ' Select with no filter returns every row of the loaded table as an array.
        prvAziendeGestite = MyAziende.GetDataTable.Select()
    End Function

    ''' <summary>
    ''' Only an existing row is updated, so a user with no saved configuration keeps none after this
    ''' call.
    ''' </summary>
    Public Sub SetUserConfig(ByVal CodApp As Integer, ByVal UserID As Integer)
        Dim UtentiConf As New UtentiConfigurazioni(prvEnvConn.Conn, "UtentiConfigurazioni", CodApp, UserID)

        UtentiConf.GetTable()

        If UtentiConf.RecordCount > 0 Then
            If CodApp = EnvCodApp.APP_CONSOLIDATO Then
                UtentiConf("HoldingID") = prvEnvHolding.HoldingCorrente
            End If

            UtentiConf("AziendaID") = prvEnvAziende.AziendaCorrente

            UtentiConf("PeriodoA") = prvEnvPeriodi.Periodo(EnvPeriodo.PeriodoA)
            UtentiConf("PeriodoB") = prvEnvPeriodi.Periodo(EnvPeriodo.PeriodoB)
            UtentiConf("PeriodoC") = prvEnvPeriodi.Periodo(EnvPeriodo.PeriodoC)
            UtentiConf("PeriodoD") = prvEnvPeriodi.Periodo(EnvPeriodo.PeriodoD)
            UtentiConf("PeriodoE") = prvEnvPeriodi.Periodo(EnvPeriodo.PeriodoE)

            ' Months and years are read back from EnvPeriodi rather than from prvMese and
            ' prvEsercizio, so changes made only through MeseConfig or EsercizioConfig are not
            ' saved here.
            UtentiConf("MeseA") = prvEnvPeriodi.Mese("A")
            UtentiConf("EsercizioA") = prvEnvPeriodi.Esercizio("A")

            UtentiConf("MeseB") = prvEnvPeriodi.Mese("B")
            UtentiConf("EsercizioB") = prvEnvPeriodi.Esercizio("B")

            UtentiConf("MeseC") = prvEnvPeriodi.Mese("C")
            UtentiConf("EsercizioC") = prvEnvPeriodi.Esercizio("C")

            UtentiConf.Update()
        End If

        UtentiConf.Dispose()
        UtentiConf = Nothing

    End Sub
End Class
