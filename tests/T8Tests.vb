Imports System.Windows.Forms
Imports InovarMais.Core.Bus

''' <summary>The report buttons that came into the build last (T8), each through its own print path.</summary>
Public Class T8Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>Makes the button as the start does.</summary>
    Private Shared Function Botao(tipo As Type) As IAmReportButton
        Dim opcional = tipo.GetConstructors().FirstOrDefault(Function(c) c.GetParameters().All(Function(p) p.IsOptional))
        If opcional IsNot Nothing Then Return CType(opcional.Invoke(opcional.GetParameters().Select(Function(p) p.DefaultValue).ToArray()), IAmReportButton)
        If tipo.GetConstructor({GetType(Boolean)}) IsNot Nothing Then Return CType(Activator.CreateInstance(tipo, False), IAmReportButton)
        Return CType(Activator.CreateInstance(tipo, JanelaPrincipal.NomeBarraProfissional), IAmReportButton)
    End Function

    ''' <summary>
    ''' Clicks the button (Print(False)) and answers the windows it opens: the options dialog is filled by the
    ''' choice and printed; another window goes to trata when given (which closes it), else is read and closed.
    ''' Returns the printed file's text (a PDF read by pdftotext, a workbook or document by the text of its
    ''' parts), Nothing when none; the windows' texts in avisos.
    ''' </summary>
    Private Shared Function Imprime(botao As IAmReportButton, ByRef avisos As String, Optional escolhe As Action(Of Form) = Nothing, Optional trata As Func(Of Form, Boolean) = Nothing) As String
        Dim impresso As New Impresso()
        Dim textos As New List(Of String)
        Dim tratadas As New HashSet(Of Form)
        Dim voltas = 0
        Using relogio As New Timer With {.Interval = 50}
            AddHandler relogio.Tick,
                Sub()
                    voltas += 1
                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not tratadas.Contains(x)).ToList()
                        tratadas.Add(f)
                        If TypeOf f Is JEscolhePreImpressaoOpcoes Then
                            If escolhe IsNot Nothing Then escolhe(f)
                            Descendentes(f).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
                            If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                        ElseIf trata Is Nothing OrElse Not trata(f) Then
                            textos.Add(f.GetType().Name & ": " & String.Join(" ", Descendentes(f).Where(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is Label).Select(Function(c) c.Text)))
                            f.Close()
                        End If
                    Next
                    If voltas > 400 Then Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(x) x.Close())
                End Sub
            relogio.Start()
            MessageBus.Instance.Register(impresso)
            Try
                botao.Print(False)
                ' Work that the code runs in the background ends on the UI thread: wait for the file.
                Dim ate = Now.AddSeconds(20)
                While impresso.Ficheiro Is Nothing AndAlso botao.PDF Is Nothing AndAlso Now < ate
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            Finally
                MessageBus.Instance.Unregister(impresso)
            End Try
        End Using
        avisos = String.Join(" | ", textos)
        Return Texto(If(impresso.Ficheiro, botao.PDF))
    End Function

    ''' <summary>The text of a file: a PDF's by pdftotext, a zipped document's (xlsx, docx) from its parts, else its bytes.</summary>
    Private Shared Function Texto(ficheiro As Byte()) As String
        If ficheiro Is Nothing Then Return Nothing
        If ficheiro.Length > 4 AndAlso Text.Encoding.ASCII.GetString(ficheiro, 0, 4) = "%PDF" Then Return Impresso.TextoDoPdf(ficheiro)
        If ficheiro.Length > 2 AndAlso ficheiro(0) = AscW("P"c) AndAlso ficheiro(1) = AscW("K"c) Then
            Using livro As New IO.Compression.ZipArchive(New IO.MemoryStream(ficheiro))
                Return String.Concat(livro.Entries.Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd()))
            End Using
        End If
        Return Text.Encoding.UTF8.GetString(ficheiro)
    End Function

    ''' <summary>Asserts that the button, made as the start does, prints a file with the text.</summary>
    Private Shared Sub ImprimeCom(tipo As Type, texto As String, Optional escolhe As Action(Of Form) = Nothing, Optional trata As Func(Of Form, Boolean) = Nothing)
        Dim avisos As String = Nothing
        Dim impresso = If(Imprime(Botao(tipo), avisos, escolhe, trata), "(sem ficheiro)")
        Assert.True(impresso.Contains(texto), $"{tipo.Name}: {Left(impresso, 300)} / {Left(avisos, 1500)}")
    End Sub

    <Theory>
    <InlineData(GetType(EB203))>
    <InlineData(GetType(EB203b))>
    <InlineData(GetType(EB198))>
    Public Sub Botao_imprime_o_aluno_da_turma(tipo As Type)
        ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

End Class
