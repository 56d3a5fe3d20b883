Option Explicit On 
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System

Public Enum CriterioArrotondamento
	MaggioreUguale05 = 0
	Maggiore05 = 1
End Enum

''' <summary>
''' Codes are explicit and out of sequence. Values stored or compared by number depend on these
''' exact codes.
''' </summary>
Public Enum EnvCodApp
	APP_BILANCIO = 27
	APP_CONSOLIDATO = 9
	APP_RENDICONTO = 3
	' Codes of applications that neither Bilancio.NET nor Rendiconto.NET starts as.
	ABM35 = 2187
	CadEditor = 6561
End Enum

Public Enum CategoriaBilancio
	BILANCIO = 1
	BILANCIO_RETTIFICATO = 2
	BILANCIO_AGGREGATO = 3
	BILANCIO_CONSOLIDATO = 4
	BILANCIO_CONSOLIDATO_RETTIFICATO = 5
	' Statement forms (ordinary, abridged) that QuadraturaLayout reads the result of from Risultato_Esercizio.
	Ordinarioinforme = 6
	Abbreviatoinforme = 7
End Enum
