' Declares the contracts that report buttons and pre-print forms implement, plus a Zip helper
' built on SharpZipLib. The shared CompressStreamsToByteArray overloads turn one or more streams
' into an in-memory archive. The overloads that derive entry names all pass them on to the List(Of
' IO.Stream) overload, which writes one entry per stream and returns the finished bytes.
' DeCompress opens an archive on disk and passes each entry to ExtractFile, which resolves and
' checks the destination before CopyStreams writes it. A Zip instance instead queues JSON entries
' through AddAsJsonToZip and writes them all, password-protected, in one RetornaZipComPassWord
' call.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos
Imports Telerik.Reporting
Imports i9.Services.Reports
Imports Gizmox.WebGUI.Common.Interfaces
Imports System.Text
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports Relatorios.Profissional
Imports InovarMais.Core.Web.Sessions

''' <summary>
''' Size is required, while Top and Left are nullable, so a configurator can return a picture box
''' with no position set.
''' </summary>
Public Interface IPictureBoxSettings
    Property Width As Integer
    Property Height As Integer
    Property Top As Integer?
    Property Left As Integer?

End Interface


''' <summary>
''' Each method derives a logo's size and position from the report width and its Crystal Reports
''' page margins.
''' </summary>
Public Interface IPictureBoxConfigurator

    Function GetLogoEsquerda(ByVal reportWidth As Double, ByVal reportMargins As CrystalDecisions.Shared.PageMargins) As IPictureBoxSettings
    Function GetLogoDireita(ByVal reportWidth As Double, ByVal reportMargins As CrystalDecisions.Shared.PageMargins) As IPictureBoxSettings
    Function GetLogoSoMinEduTra(ByVal reportWidth As Double, ByVal reportMargins As CrystalDecisions.Shared.PageMargins) As IPictureBoxSettings
    Function GetLogoMinTrabalho(ByVal reportWidth As Double, ByVal reportMargins As CrystalDecisions.Shared.PageMargins) As IPictureBoxSettings
    Function GetLogoMinEducacao(ByVal reportWidth As Double, ByVal reportMargins As CrystalDecisions.Shared.PageMargins) As IPictureBoxSettings


    ''' <summary>
    ''' Do logotipo do ministerio
    ''' </summary>
    Function GetLogoRodape(ByVal reportWidth As Double, ByVal reportMargins As CrystalDecisions.Shared.PageMargins) As IPictureBoxSettings

End Interface

Public Interface ImPrePrintable
    Function BadDataOn() As List(Of String)
    ''' <summary>
    ''' The options are passed ByRef, so an implementation can replace the DTO instance the caller
    ''' holds.
    ''' </summary>
    Sub Print(ByRef opcoes As PrePrintDTO)
    Sub OpcionalMethod(ByVal param As Object())
End Interface

Public Interface ImReportSessionPopulatable
    Sub FillReportData()
End Interface

''' <summary>
''' Every member has an explicit value, so a new member needs a number not already taken for
''' existing members to keep theirs.
''' </summary>
Public Enum ReportDataNeeded
    Turmas = 0
    Turma = 1
    TurmasAno = 2
    Professor = 3
    Disciplina = 4
    GrupoApoio = 5
    Aluno = 6
    Anos = 7
    Alunos = 8
    AnoLectivo = 9
    Escolas = 10
    TodasSituacoes = 11
    Curso = 12
    TurmaEProfessoresProfissional = 13
    TurmasRegularEProfissional = 14
    ProfessorProfissional = 15
    DisciplinaProfissional = 16
End Enum


Public Interface IAmReportButton

    ReadOnly Property NomeExtensoRelatorio As String
    ReadOnly Property NomeReduzidoRelatorio As String
    ReadOnly Property NiveisEnsino As NivelEnsino()
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean)

    ReadOnly Property PDF() As Byte()

    Sub Print(ByVal send As Boolean)

End Interface

''' <summary>
''' para metodos espeficos dos reports de a partir de documentos
''' </summary>
Public Interface IAmReportComunicacoes
    Sub PrintComunicacoes(ByVal send As Boolean, ByVal idMatricula As Integer, ByVal idAluno As Integer, ByVal idTurma As Integer, dtoR As DTOReport)
End Interface
''' <summary>
''' Para reports a partir da DL54
''' </summary>
Public Interface IDL54ProcessoReport
    Sub PrintMany(idsProcesso As List(Of Integer))
End Interface


''' <summary>
''' The shared methods use only local streams; the three fields serve the instance path, from the
''' constructor through AddAsJsonToZip to RetornaZipComPassWord.
''' </summary>
Public Class Zip

    Private ms As System.IO.MemoryStream
    Private zipNewFile As ICSharpCode.SharpZipLib.Zip.ZipOutputStream
    ''' <summary>
    ''' Entries are held with their bytes rather than written at once, so the password set later in
    ''' RetornaZipComPassWord is in place before any entry reaches the stream.
    ''' </summary>
    Private pendingEntries As New List(Of Tuple(Of ICSharpCode.SharpZipLib.Zip.ZipEntry, Byte()))

    ''' <summary>
    ''' A single stream becomes one entry named "pag_1" plus the extension, for example "pag_1.pdf".
    ''' </summary>
    Public Shared Function CompressStreamsToByteArray(ByVal mStream As IO.Stream, ByVal fileExtension As String) As Byte()
        Return Zip.CompressStreamsToByteArray((New IO.Stream() {mStream}).ToList(), (New String() {"pag_1" & fileExtension}).ToList())
    End Function

    Public Shared Function CompressStreamsToByteArray(ByVal mStreams As List(Of IO.Stream), ByVal fileExtension As String) As Byte()
        Dim fileNames As New List(Of String)
        ' Names are numbered from 1 in list order: three streams with ".pdf" give pag_1.pdf,
        ' pag_2.pdf and pag_3.pdf.
        For index As Integer = 1 To mStreams.Count
            fileNames.Add("pag_" & index & fileExtension)
        Next

        Return Zip.CompressStreamsToByteArray(mStreams, fileNames)
    End Function

    Public Shared Function CompressStreamsToByteArray(ByVal mStreamsWithNames As List(Of Tuple(Of String, IO.Stream)), ByVal fileExtension As String) As Byte()
        Dim fileNames As New List(Of String)
        Dim streams As New List(Of IO.Stream)

        For Each t As Tuple(Of String, IO.Stream) In mStreamsWithNames
            Dim fileName As String = t.Item1
            ' The counter restarts for each tuple, and the loop skips every suffix already taken,
            ' so "notas" three times gives notas.pdf, notas(1).pdf and notas(2).pdf.
            Dim n As Integer = 0
            ' A repeated name gets the next free "(n)" before the extension. For example, "notas"
            ' twice with ".pdf" gives "notas.pdf" and "notas(1).pdf".
            Do While fileNames.Contains(fileName & fileExtension)
                n += 1
                fileName = t.Item1 & "(" & n & ")"
            Loop
            fileNames.Add(fileName & fileExtension)
            streams.Add(t.Item2)
        Next

        Return Zip.CompressStreamsToByteArray(streams, fileNames)
    End Function

    Private Function RenameFile(ByVal fileName As String) As String
        Return fileName
    End Function

    ''' <summary>
    ''' Same steps as the IO.Stream overload, for MemoryStream lists; fewer names than streams
    ''' throws, and extra names are ignored.
    ''' </summary>
    Public Shared Function CompressStreamsToByteArray(ByVal mStreams As List(Of IO.MemoryStream), ByVal fileNames As List(Of String)) As Byte()
        If fileNames.Count < mStreams.Count Then
            Throw New Exception("Faltam nomes de ficheiro para o arquivo zipado a criar.")
        End If

        Using ms As New IO.MemoryStream()
            Using zipNewFile As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(ms)

                For i As Integer = 0 To mStreams.Count - 1
                    Dim buffer As Byte() = mStreams(i).ToByteArray(8192)
                    Dim fileName As String = fileNames(i)

                    Dim newZipEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(fileName)
                    zipNewFile.PutNextEntry(newZipEntry)
                    zipNewFile.Write(buffer, 0, buffer.Length)
                    zipNewFile.CloseEntry()
                Next

                '----------------------
                'NOW, COMPLETE THE ZIP
                '----------------------
                zipNewFile.Finish()
                ' Finish writes the archive's central directory; without it the returned bytes
                ' would not be a readable zip.
                zipNewFile.Close()

                'FINALIZE OPERATIONS WITH MEMORY ZIP STREAM
                ms.Close()

                ' MemoryStream.ToArray still returns the contents after the stream is closed,
                ' which is why the bytes can be read here.
                Return ms.ToArray 'Return the ZIP as Byte array
            End Using
        End Using
    End Function

    ''' <summary>
    ''' All the name-deriving overloads end here. An empty stream list produces an archive with no
    ''' entries.
    ''' </summary>
    Public Shared Function CompressStreamsToByteArray(ByVal mStreams As List(Of IO.Stream), ByVal fileNames As List(Of String)) As Byte()
        If fileNames.Count < mStreams.Count Then
            Throw New Exception("Faltam nomes de ficheiro para o arquivo zipado a criar.")
        End If

        Using ms As New IO.MemoryStream()
            Using zipNewFile As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(ms)

                For i As Integer = 0 To mStreams.Count - 1
                    Dim buffer As Byte() = mStreams(i).ToByteArray(8192)
                    Dim fileName As String = fileNames(i)

                    Dim newZipEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(fileName)
                    zipNewFile.PutNextEntry(newZipEntry)
                    zipNewFile.Write(buffer, 0, buffer.Length)
                    zipNewFile.CloseEntry()
                Next

                '----------------------
                'NOW, COMPLETE THE ZIP
                '----------------------
                zipNewFile.Finish()
                zipNewFile.Close()

                'FINALIZE OPERATIONS WITH MEMORY ZIP STREAM
                ms.Close()

                Return ms.ToArray 'Return the ZIP as Byte array
            End Using
        End Using
    End Function


    ''' <summary>
    ''' The password is set only when one is given; each entry's stream is disposed after
    ''' extraction, and the archive is closed even if an extraction throws.
    ''' </summary>
    Public Shared Sub DeCompress(ByVal zipFilePath As String, ByVal targetPath As String, ByVal password As String)
        Dim zf As New ICSharpCode.SharpZipLib.Zip.ZipFile(zipFilePath)
        If (Not String.IsNullOrEmpty(password)) Then
            zf.Password = password
        End If

        Dim sr As System.IO.Stream = Nothing
        Try
            For Each ze As ICSharpCode.SharpZipLib.Zip.ZipEntry In zf
                sr = zf.GetInputStream(ze)
                Try
                    ExtractFile(sr, ze, targetPath)
                Finally
                    If (sr IsNot Nothing) Then
                        sr.Dispose()
                    End If
                End Try
            Next
        Finally
            zf.Close()
        End Try
    End Sub

    Public Shared Sub DeCompress(ByVal zipFilePath As String, ByVal targetPath As String)
        DeCompress(zipFilePath, targetPath, "")
    End Sub

    ''' <summary>
    ''' With an empty target directory, entry paths are resolved against the process's current
    ''' directory.
    ''' </summary>
    Public Shared Sub DeCompress(ByVal zipFilePath As String)
        DeCompress(zipFilePath, "", "")
    End Sub

    Private Shared Sub ExtractFile(ByVal inputStream As System.IO.Stream, ByVal theEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry, ByVal targetDir As String)
        Dim fileName = ""

        'se o nome tem full path extrair só o nome e a extensão
        If IO.Path.IsPathRooted(theEntry.Name) Then
            Dim root = IO.Path.GetPathRoot(theEntry.Name)
            root = theEntry.Name.Substring(root.Length)
            fileName = IO.Path.Combine(IO.Path.GetDirectoryName(root), IO.Path.GetFileName(theEntry.Name))
        Else
            fileName = theEntry.Name
        End If

        Dim target = IO.Path.Combine(targetDir, fileName)

        ' Resolve the canonical full path for sanity-checks below.
        Dim madedPath = IO.Path.GetFullPath(targetDir & IO.Path.DirectorySeparatorChar)
        Dim destPath = IO.Path.GetFullPath(target)

        ' Guard against ZIP-slip path-traversal (../, absolute, drive-rooted entries).
        If Not destPath.StartsWith(madedPath, System.StringComparison.OrdinalIgnoreCase) Then
            Throw New System.IO.IOException("Zip entry '" & theEntry.Name &
                "' resolves outside the target extraction directory.")
        End If

        ' For a folder entry such as "docs/", the full path ends in a separator, so this yields
        ' the folder itself; it is created here and no file is written for it.
        Dim directoryName = IO.Path.GetDirectoryName(destPath)
        '创建目录  
        If Not IO.Directory.Exists(directoryName) Then
            IO.Directory.CreateDirectory(directoryName)
        End If

        'ao colocar ficheiros na raiz do zip a fileName vem vazio dando erro,
        'mas tem o nome da pasta, pois nas pastas não vem vazio.
        If Not String.IsNullOrEmpty(fileName) And Not IO.Path.GetFileName(fileName) = "" Then
            ' FileMode.Create overwrites any file already at the destination.
            Using sw = New IO.FileStream(destPath, IO.FileMode.Create, IO.FileAccess.Write)
                '将源文件的内容Stream  
                CopyStreams(inputStream, sw)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Copies chunk by chunk until Read returns 0, so streams of any length go through a fixed
    ''' buffer.
    ''' </summary>
    Private Shared Sub CopyStreams(ByVal source As IO.Stream, ByVal destination As IO.Stream)
        Dim bytes As Byte() = New Byte(8192) {}
        Dim len As Integer = 0
        len = source.Read(bytes, 0, bytes.Length)
        Do While (len > 0)
            destination.Write(bytes, 0, len)
            len = source.Read(bytes, 0, bytes.Length)
        Loop
        destination.Flush()
    End Sub

    ''' <summary>
    ''' Level 9 is the highest compression level and applies to every entry this instance writes.
    ''' </summary>
    Public Sub New()
        Me.ms = New System.IO.MemoryStream
        Me.zipNewFile = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(ms)
        Me.zipNewFile.SetLevel(9)
    End Sub

    ''' <summary>
    ''' A null json is skipped without error. UTF8Encoding(False) writes no byte order mark, and the
    ''' entry's timestamp is the moment it was queued, not when the archive is written.
    ''' </summary>
    Public Sub AddAsJsonToZip(ByVal json As String, ByVal filename As String)
        If json IsNot Nothing Then
            Dim encoding As System.Text.UTF8Encoding
            encoding = New System.Text.UTF8Encoding(False)
            ' Convert to bytes
            Dim byteJson() As Byte = encoding.GetBytes(json)

            'Keep the new entry until the zip is completed
            Dim newEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(filename)
            newEntry.DateTime = DateTime.Now
            Me.pendingEntries.Add(Tuple.Create(newEntry, byteJson))
        End If
    End Sub

    ''' <summary>
    ''' All queued entries are written here, after the password is set, so each one is encrypted.
    ''' Close also closes the memory stream, and ToArray still reads it afterwards. Because the
    ''' streams end closed, an instance produces one archive.
    ''' </summary>
    Public Function RetornaZipComPassWord(ByVal PassWord As String) As Byte()
        Me.zipNewFile.Password = PassWord
        For Each pending As Tuple(Of ICSharpCode.SharpZipLib.Zip.ZipEntry, Byte()) In Me.pendingEntries
            Me.zipNewFile.PutNextEntry(pending.Item1)
            Me.zipNewFile.Write(pending.Item2, 0, pending.Item2.Length)
            Me.zipNewFile.CloseEntry()
        Next
        Me.zipNewFile.IsStreamOwner = True
        Me.zipNewFile.UseZip64 = ICSharpCode.SharpZipLib.Zip.UseZip64.On
        Me.zipNewFile.Finish()
        Me.zipNewFile.Close()
        Me.ms.Close()
        Return Me.ms.ToArray
    End Function

End Class
