' Stand-in for the Spire.Pdf library, which no registry here serves: only the types and members that
' Scan's PdfEncrypt calls (load a PDF, set its security, save it, release it). The PDF work is handed on to PDFsharp.
Imports PdfSharp.Pdf.IO

Namespace Spire.Pdf
    Public Enum FileFormat
        PDF
    End Enum

    Public Class PdfDocument
        Implements IDisposable
        Private doc As PdfSharp.Pdf.PdfDocument
        Public ReadOnly Property Security As New Security.PdfSecurity

        Public Sub LoadFromFile(ByVal path As String)
            ' Read into memory first, so the same path can be written again by SaveToFile.
            doc = PdfReader.Open(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(path)), PdfDocumentOpenMode.Modify)
        End Sub

        Public Sub SaveToFile(ByVal path As String, ByVal format As FileFormat)
            Dim settings = doc.SecuritySettings
            If Security.KeySize = Spire.Pdf.Security.PdfEncryptionKeySize.Key256Bit Then doc.SecurityHandler.SetEncryptionToV5()
            settings.UserPassword = Security.UserPassword
            settings.OwnerPassword = Security.OwnerPassword
            settings.PermitPrint = (Security.Permissions And Spire.Pdf.Security.PdfPermissionsFlags.Print) <> 0
            settings.PermitFullQualityPrint = settings.PermitPrint
            settings.PermitExtractContent = (Security.Permissions And Spire.Pdf.Security.PdfPermissionsFlags.CopyContent) <> 0
            settings.PermitModifyDocument = False
            settings.PermitAnnotations = False
            settings.PermitFormsFill = False
            settings.PermitAssembleDocument = False
            doc.Save(path)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If doc IsNot Nothing Then doc.Dispose()
        End Sub
    End Class
End Namespace

Namespace Spire.Pdf.Security
    Public Enum PdfEncryptionKeySize
        Key256Bit
    End Enum

    <Flags>
    Public Enum PdfPermissionsFlags
        Print = 4
        CopyContent = 16
    End Enum

    Public Class PdfSecurity
        Public Property KeySize As PdfEncryptionKeySize
        Public Property OwnerPassword As String
        Public Property UserPassword As String
        Public Property Permissions As PdfPermissionsFlags
    End Class
End Namespace
