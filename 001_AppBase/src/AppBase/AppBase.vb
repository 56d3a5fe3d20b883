' Defines the result objects for balance-level checks. An incompatibility holds its kind, the
' field name and the balance row. An anomaly holds its kind, the field name, a company code and
' the balance row. Each object is filled once by its constructor and exposed through read-only
' properties, and a CollectionBase subclass for each type adds items one at a time.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlTypes

Namespace AppBase
Public Class InfoIncompatibilita
  Public Enum TipoIncompatibilita
      Struttura = 1
      Campo = 2
  End Enum

  Private prvTipo As TipoIncompatibilita
  Private prvNomeCampo As String
  Private prvBilancio As DataRow

  Public ReadOnly Property Tipo() As TipoIncompatibilita
    Get
      Tipo = prvTipo
    End Get
  End Property

  Public ReadOnly Property NomeCampo() As String
    Get
      NomeCampo = prvNomeCampo
    End Get
  End Property

  Public ReadOnly Property Bilancio() As DataRow
    Get
      Bilancio = prvBilancio
    End Get
  End Property

  Public Sub New(ByVal Tipo As TipoIncompatibilita, ByRef NomeCampo As String, ByRef Bilancio As DataRow)
    prvTipo = Tipo
    prvNomeCampo = NomeCampo
    prvBilancio = Bilancio
  End Sub
End Class

Public Class InfoIncompatibilitaCollection
  Inherits CollectionBase

  Public Sub Add(ByRef Incompatibilita As InfoIncompatibilita)
    List.Add(Incompatibilita)
  End Sub
End Class

Public Class ContiAnomali
  Public Enum TipoAnomalia
      ContoInesistente = 1
      CampoNonConforme = 2
  End Enum

  Private prvTipo As TipoAnomalia
  Private prvNomeCampo As String
  Private prvCodSocieta As Integer
  Private prvBilancioRiga As DataRow

  Public ReadOnly Property Tipo() As TipoAnomalia
    Get
      Tipo = prvTipo
    End Get
  End Property

  Public ReadOnly Property NomeCampo() As String
    Get
      NomeCampo = prvNomeCampo
    End Get
  End Property

  Public ReadOnly Property CodSocieta() As Integer
    Get
      CodSocieta = prvCodSocieta
    End Get
  End Property

  Public ReadOnly Property BilancioRiga() As DataRow
    Get
      BilancioRiga = prvBilancioRiga
    End Get
  End Property

  ''' <summary>
  ''' The ByRef parameters are only read, so the callers' variables are never changed.
  ''' </summary>
  Public Sub New(ByVal Tipo As TipoAnomalia, ByRef NomeCampo As String, ByRef CodSocieta As Integer, ByRef BilancioRiga As DataRow)
    prvTipo = Tipo
    prvNomeCampo = NomeCampo
    prvCodSocieta = CodSocieta
    prvBilancioRiga = BilancioRiga
  End Sub
End Class

Public Class ContiAnomaliCollection
  Inherits CollectionBase

  Public Sub Add(ByRef Conto As ContiAnomali)
    List.Add(Conto)
  End Sub
End Class

''' <summary>
''' Declares no constructor, so only the implicit parameterless one exists and the base Exception
''' message is used.
''' </summary>
Public Class ParametriBilanciNonValidiException
  Inherits Exception
End Class
End Namespace
