Imports InovarMais.Core.Bus
Imports InovarServices.EnsinoBasico
Imports Msg = EnsinoBasico.Msg

''' <summary>Takes the file that a button printed without sending (Print(False)) hands to the bus.</summary>
Public Class Impresso
    Implements IHandle(Of Msg.ImprimeRelatorio)

    ''' <summary>
    ''' Stays Nothing until an ImprimeRelatorio message arrives. TextoDe asserts it is set, so a
    ''' button that prints without publishing its file fails there. Each later message overwrites
    ''' the earlier one, so the last file published wins.
    ''' </summary>
    Public Ficheiro As Byte()
    Public Extensao As String

    Public ReadOnly Property Identity As String Implements IIdentityible.Identity
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Copies the bytes and the extension straight from the message. Any button that publishes
    ''' while this handler is registered lands here.
    ''' </summary>
    Public Sub React(message As Msg.ImprimeRelatorio) Implements IHandle(Of Msg.ImprimeRelatorio).React
        Ficheiro = message.FileBytes
        Extensao = message.Ext
    End Sub

    ''' <summary>The text of the file that the button prints without sending: a PDF read by pdftotext, any other format as its bytes.</summary>
    Public Shared Function TextoDe(botao As IAmReportButton) As String
        Dim impresso As New Impresso()
        ' The handler is on the shared bus only around Print. The Finally removes it even when
        ' Print throws, so it cannot go on catching files published by later tests.
        MessageBus.Instance.Register(impresso)
        Try
            botao.Print(False)
        Finally
            MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.NotNull(impresso.Ficheiro)
        ' The extension is compared exactly and case-sensitively: only ".pdf" goes through
        ' pdftotext. Any other extension, ".PDF" included, is decoded as UTF-8 bytes.
        Return If(impresso.Extensao = ".pdf", TextoDoPdf(impresso.Ficheiro), Text.Encoding.UTF8.GetString(impresso.Ficheiro))
    End Function

    ''' <summary>The text of the file that the button writes to the downloads folder under the name.</summary>
    Public Shared Function TextoDescarregado(botao As IAmReportButton, nome As String) As String
        Dim ficheiro = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), nome)
        ' Deleting first means the bytes read below can only come from this Print and not from a
        ' file an earlier run left. File.Delete does not throw when the file is absent. If the
        ' button writes nothing, ReadAllBytes throws FileNotFoundException and the test fails.
        IO.File.Delete(ficheiro)
        botao.Print(False)
        Try
            Return TextoDoPdf(IO.File.ReadAllBytes(ficheiro))
        Finally
            ' The downloaded file is removed even when reading it or running pdftotext throws.
            IO.File.Delete(ficheiro)
        End Try
    End Function

    ''' <summary>The PDF's text, as pdftotext (poppler-utils) reads it from a temporary file.</summary>
    Public Shared Function TextoDoPdf(conteudo As Byte()) As String
        ' GetTempFileName creates an empty file with a unique name. The bytes are written into it
        ' because pdftotext reads its input from a path.
        Dim pdf = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllBytes(pdf, conteudo)
            ' The final "-" sends the text to standard output instead of a file, and the quotes
            ' keep a path with spaces as one argument. UseShellExecute must be False for
            ' RedirectStandardOutput to work.
            Using p = Process.Start(New ProcessStartInfo("pdftotext", $"-enc UTF-8 ""{pdf}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
                ' Output is read to the end before waiting. Waiting first could stall pdftotext on
                ' a full output pipe while this side waits for it to exit.
                Dim texto = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return texto
            End Using
        Finally
            ' Runs after the Using has disposed the process, so the temporary PDF is removed
            ' whether or not pdftotext succeeded.
            IO.File.Delete(pdf)
        End Try
    End Function
End Class

Public Class BotoesTests
    Implements IDisposable

    ''' <summary>
    ''' All three keys share one value. Limpa and the other tests' cleanup delete by these
    ''' constants, so the inserts and deletes always match.
    ''' </summary>
    Private Const Turma As Integer = 9201, Aluno As Integer = 9201, Matricula As Integer = 9201
    Private Const Nome As String = "Quitéria Botões Teste"

    ''' <summary>A 2024 class of the 1st cycle with one student, chosen in the session as the start does.</summary>
    Public Sub New()
        ' Context and application come first. Limpa then clears rows a broken earlier run may have
        ' left, because the inserts below would otherwise clash on their primary keys.
        Arranque.CriaContexto()
        ApplicationHelper.GetFromApplication()
        Limpa()
        Executa("INSERT INTO turma (pk_turma, anolectivo, fk_nivelensino, designacao) VALUES (@p0, 2024, @p1, 'TB')", Turma, CInt(NivelEnsino.PrimeiroCiclo))
        Executa("INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso) VALUES (@p0, @p1, 92017)", Aluno, Nome)
        ' The enrolment ties the student to the class, with order number 1 in that class.
        Executa("INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma) VALUES (@p0, @p1, @p2, 1)", Matricula, Aluno, Turma)
        ' Set only after the inserts, so the session's report points at the class and student rows
        ' that now exist.
        Dim sessao = SessionHelper.GetFromSession()
        sessao.Report.FK_Turma = Turma
        sessao.Report.FK_Aluno = Aluno
        sessao.AnoLectivo.Inteiro = 2024
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance per test and disposes it afterwards, so the rows are removed
        ' even when the test fails.
        Limpa()
    End Sub

    Private Shared Sub Limpa()
        ' The enrolment goes first, since its fk_aluno and fk_turma point at the other two rows.
        Executa("DELETE FROM matricula WHERE pk_matricula = @p0", Matricula)
        Executa("DELETE FROM identaluno WHERE pk_identaluno = @p0", Aluno)
        Executa("DELETE FROM turma WHERE pk_turma = @p0", Turma)
    End Sub

    <Theory>
    <InlineData(GetType(EB087))>
    <InlineData(GetType(AO_21))>
    Public Sub Botao_imprime_a_turma_com_o_aluno(botao As Type)
        ' CreateInstance with no arguments needs each listed button type to have a parameterless
        ' constructor.
        Assert.Contains(Nome, Impresso.TextoDe(CType(Activator.CreateInstance(botao), IAmReportButton)))
    End Sub

    <Fact>
    Public Sub EB129_imprime_os_alunos_em_estagio_da_turma()
        ' Both the key and fk_matricula take the enrolment's number, so the delete in Finally
        ' finds the row by that same value.
        Executa("INSERT INTO estagioaluno (pk_estagioaluno, fk_matricula, datainicio) VALUES (@p0, @p0, '2025-01-06')", Matricula)
        Try
            Assert.Contains(Nome, Impresso.TextoDe(New EB129()))
        Finally
            ' Deleted here, before Dispose runs Limpa, because this row points at the enrolment
            ' that Limpa removes.
            Executa("DELETE FROM estagioaluno WHERE pk_estagioaluno = @p0", Matricula)
        End Try
    End Sub

    <Theory>
    <InlineData(GetType(P001))>
    <InlineData(GetType(P100))>
    Public Sub Botao_profissional_descarrega_o_ficheiro_com_o_aluno_da_turma(botao As Type)
        ' The professional tables reuse the same keys and point at the student row the constructor
        ' inserted.
        Executa("INSERT INTO profissional.turma (pk_turma, anolectivo, designacao) VALUES (@p0, 2024, 'TP')", Turma)
        Executa("INSERT INTO profissional.matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma) VALUES (@p0, @p1, @p2, 1)", Matricula, Aluno, Turma)
        ' The professional school year is a separate session value from the one the constructor
        ' sets.
        SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro = 2024
        Try
            ' The "BarraP" string is passed as the single constructor argument of each listed
            ' type.
            Dim b = CType(Activator.CreateInstance(botao, "BarraP"), IAmReportButton)
            Assert.Contains(Nome, Impresso.TextoDe(b))
        Finally
            ' Enrolment before class, and both before Dispose deletes the student they point at.
            Executa("DELETE FROM profissional.matricula WHERE pk_matricula = @p0", Matricula)
            Executa("DELETE FROM profissional.turma WHERE pk_turma = @p0", Turma)
        End Try
    End Sub

    ''' <summary>The statistics buttons export the table that the statistics screen left in the session.</summary>
    <Fact>
    Public Sub EXEstatisticaAluno_guarda_a_estatistica_da_sessao_num_livro_Excel()
        ' The column and row go straight into the session's own table object, which the button
        ' reads when Print runs.
        Dim estatistica = SessionHelper.GetFromSession().Report.Reporting_DataTable_Estatistica_Alunos
        estatistica.Columns.Add("Aluno")
        estatistica.Rows.Add(Nome)
        Dim botao As New EXEstatisticaAluno()

        botao.Print(False)

        ' The button leaves the workbook bytes in PDF. The workbook is a zip, so every entry's
        ' text is concatenated and the name is found in whichever part holds it.
        Using livro As New IO.Compression.ZipArchive(New IO.MemoryStream(botao.PDF))
            Dim xml = String.Concat(livro.Entries.Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd()))
            Assert.Contains(Nome, xml)
        End Using
    End Sub

End Class
