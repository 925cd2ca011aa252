Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    Partial Friend Module Resources

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _CS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _CS1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CS1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FB1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FB1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FC1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FC1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FD1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FD1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _FS1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_FS1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property _On() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("_On", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RB1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RB1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RC1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RC1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RD1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RD1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _RS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_RS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Accelera_InFolle() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Accelera_InFolle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Accensione() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Accensione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Aeroporti() As String
            Get
                Return ResourceManager.GetString("Aeroporti", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Airline() As String
            Get
                Return ResourceManager.GetString("Airline", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Anguria() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Anguria", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Applause() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Applause", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Aquila() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Aquila", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Arancia() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Arancia", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property axe_throw() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("axe_throw", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Banana() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Banana", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bar() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bar", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Benvenuto_Registrazione() As String
            Get
                Return ResourceManager.GetString("Benvenuto_Registrazione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Cane() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Cane", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Cavallo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Cavallo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Cavallo1() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Cavallo1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property claps() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("claps", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Comuni_IlMeteo() As String
            Get
                Return ResourceManager.GetString("Comuni_IlMeteo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Corvo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Corvo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property crunch() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("crunch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Dino() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Dino", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Doppia() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Doppia", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Doppia2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Doppia2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Folle() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Folle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Gabbiano() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Gabbiano", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Gallo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Gallo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property gameover() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("gameover", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Gatto() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Gatto", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property griffin_a() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("griffin_a", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Grillo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Grillo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Gufo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Gufo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property handle() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("handle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property hit() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("hit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Informativa_accesso_Servizi_Winlucy() As String
            Get
                Return ResourceManager.GetString("Informativa_accesso_Servizi_Winlucy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property InformativaRegistrazione() As String
            Get
                Return ResourceManager.GetString("InformativaRegistrazione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property InsertsCoins() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("InsertsCoins", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Labirinto___Aiuto() As String
            Get
                Return ResourceManager.GetString("Labirinto___Aiuto", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Labirinto___Storia_guardia_e_parola_dordine() As String
            Get
                Return ResourceManager.GetString("Labirinto___Storia_guardia_e_parola_dordine", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property LegendaTreccani() As String
            Get
                Return ResourceManager.GetString("LegendaTreccani", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Limone() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Limone", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property listagz() As String
            Get
                Return ResourceManager.GetString("listagz", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LogoLega() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LogoLega", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Lupo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Lupo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Maiale() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Maiale", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property manuale_libroparlatouici() As String
            Get
                Return ResourceManager.GetString("manuale_libroparlatouici", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property manuale_registrazione() As String
            Get
                Return ResourceManager.GetString("manuale_registrazione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Mela() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mela", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Metronomo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Metronomo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Mucca() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Mucca", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Off() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Off", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Passi() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Passi", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property pdftotext() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("pdftotext", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Porta_che_si_apre() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Porta_che_si_apre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property potion_a() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("potion_a", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property potion_a1() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("potion_a1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property Procedura_Abbonamento_Adige() As String
            Get
                Return ResourceManager.GetString("Procedura_Abbonamento_Adige", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property qs() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("qs", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retro() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Retro", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RS1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RS1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property RuggitoLeone() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("RuggitoLeone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property ScaryScream() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("ScaryScream", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Scimpanze() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Scimpanze", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property skeleton_a() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("skeleton_a", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Slot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Slot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property spear_a() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("spear_a", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property TextFile1() As String
            Get
                Return ResourceManager.GetString("TextFile1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Tigre() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Tigre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Toc() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Toc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property TreccaniCRY() As String
            Get
                Return ResourceManager.GetString("TreccaniCRY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Turkey() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Turkey", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property txtSupportInfo() As String
            Get
                Return ResourceManager.GetString("txtSupportInfo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Uva() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Uva", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property vcredist_x86() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("vcredist_x86", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property vecchietto() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("vecchietto", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property Win() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Win", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.String.
        '''</summary>
        Friend ReadOnly Property WinLucyStrings() As String
            Get
                Return ResourceManager.GetString("WinLucyStrings", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property woohoo() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("woohoo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una risorsa localizzata di tipo System.IO.UnmanagedMemoryStream.
        '''</summary>
        Friend ReadOnly Property zombie_a() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("zombie_a", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
