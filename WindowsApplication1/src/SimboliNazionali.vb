' Declares the native calls exported by telebook.DLL and a set of plain data structures with no
' behaviour of their own. The entry points are named after the bzip2 file API. A caller opens a
' file to get a handle, reads from it into a buffer it supplies, then closes it. The structures
' only group related fields, such as newspaper articles and sections, radio data, addresses,
' products, appointments, contacts, mail accounts and service applicants.
Imports System.Runtime.InteropServices

Module TelebookHeaders
    ''' <summary>
    ''' Cdecl must match how the DLL exports these functions, because a mismatched convention
    ''' corrupts the stack. The String arguments are marshalled as ANSI text by default.
    ''' </summary>
    <DllImport("telebook.DLL", EntryPoint:="BZ2_bzopen", CallingConvention:=CallingConvention.Cdecl)>
    Public Function BZ2_bzopen(ByVal sNomeFile As String, ByVal sMode As String) As IntPtr
    End Function

    ''' <summary>
    ''' hFile must be the handle from BZ2_bzopen. buff must point to unmanaged memory of at least
    ''' len bytes, allocated and freed by the caller.
    ''' </summary>
    <DllImport("telebook.DLL", EntryPoint:="BZ2_bzread", CallingConvention:=CallingConvention.Cdecl)>
    Public Function BZ2_bzread(ByVal hFile As IntPtr, ByVal buff As IntPtr, ByVal len As Integer) As Integer
    End Function

    ''' <summary>
    ''' Call this once after reading; the handle must not be passed to BZ2_bzread afterwards.
    ''' </summary>
    <DllImport("telebook.DLL", EntryPoint:="BZ2_bzclose", CallingConvention:=CallingConvention.Cdecl)>
    Public Sub BZ2_bzclose(ByVal hFile As IntPtr)
    End Sub
End Module

Public Structure ARTICOLO_GIORNALE_CGR
    Public Testata As String
    Public DataGiornale As Date
    Public Sezione As String
    Public Occhiello As String
    Public Titolo As String
    Public SottoTitolo As String
    Public Testo As String
End Structure

Public Structure SEZIONE_GIORNALE_CGR
    Public nomeSezione As String
    ''' <summary>
    ''' A new structure leaves this list as Nothing, so assign it before use. Copying the structure
    ''' copies the reference, so both copies share one list.
    ''' </summary>
    Public NumeroPagineSezione As System.Collections.ArrayList
End Structure

Public Structure DATIRADIO
    Public sNomeRadio As String
    Public sMediaType As String
    Public sID As String
    Public sBitRate As String
    Public sGenere As String
    Public sCT As String
    Public sLC As String
End Structure

Structure SpeditionAddress
    Public Indirizzo As String
    Public Comune As String
    Public Cap As String
    Public Provincia As String
End Structure

Structure Product
    Public Title As String
    Public Description As String
    Public Specs As String
    Public Price As String
    Public Stock As String
    Public Category As String
    Public SubCategory As String
End Structure

Public Structure APPUNTAMENTO
    ''' <summary>
    ''' Date parts are stored separately and never checked, so giorno 31 with mese 2 is accepted
    ''' here.
    ''' </summary>
    Public giorno As Integer
    Public mese As Integer
    Public anno As Integer
    Public ora As Integer
    Public minuti As Integer
    Public descrizione As String
End Structure

Public Structure PERSONA_RUBRICA
    Public nome As String
    Public cognome As String
    Public indirizzo As String
    Public cap As String
    Public citta As String
    Public provincia As String
    Public telefono As String
    Public cellulare As String
    Public email1 As String
    Public email2 As String
    Public note As String
End Structure

Public Structure EMAIL_ACCOUNT
    Public UserName As String
    Public Password As String
    Public sServerSmtp As String
    Public iPortaSmtp As Integer
    Public bEnableSSLSmtp As Boolean
    Public sServerPop3 As String
    Public iPortaPop3 As Integer
    Public bEnableSSLPop3 As Boolean
    Public NomeCompleto As String
End Structure

Public Structure DATI_PERSONA_RICHIEDENTE_SERVIZIO
    Public sNome As String
    Public sCognome As String
    Public sIndirizzoResidenza As String
    Public sCapResidenza As String
    Public sComuneResidenza As String
    Public sProvinciaResidenza As String
    Public sCodiceFiscale As String
    Public sTelefono As String
    Public sTipoDisabilita As String
    Public sEmailServiziWL As String
    Public sPasswordServiziWL As String
    Public attivato As Boolean
    Public sNote As String
    Public bAccettaComunicazCommerciali As Boolean
    Public iGiornoNascita As Integer
    Public iMeseNascita As Integer
    Public iAnnoNascita As Integer
    Public sComuneNascita As String
    Public sProvinciaNascita As String
End Structure
