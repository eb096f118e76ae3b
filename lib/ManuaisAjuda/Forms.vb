Imports System.IO
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports ManuaisAjuda.Manuais

Namespace ManuaisAjuda.Forms

    ''' <summary>Search of the help manuals: the text is looked for in the titles and keywords of the manuals of the chosen applications; the chosen manual is opened.</summary>
    Public Class PesquisarManuaisAjuda
        Inherits UserControl

        Private ReadOnly _texto As New TextBox()
        Private ReadOnly _resultados As New ListBox()
        Private ReadOnly _btPesquisar As New Button() With {.Text = "Pesquisar"}
        Private ReadOnly _btLimpar As New Button() With {.Text = "Limpar"}
        Private ReadOnly _btDescarregar As New Button() With {.Text = "Descarregar"}
        ''' <summary>
        ''' Every manual of the list file. It is cached across PopulateForm calls until _NeedRefresh
        ''' is set.
        ''' </summary>
        Private _manuais As New List(Of Manual)
        Private _csvPath As String
        Private _manuaisPath As String
        ''' <summary>
        ''' The applications whose manuals are shown; PopulateForm never leaves it Nothing.
        ''' </summary>
        Private _aplicacoes As New List(Of AppItem)

        ''' <summary>Set to read the list file again on the next PopulateForm.</summary>
        Public _NeedRefresh As Boolean = True

        ''' <summary>
        ''' Fixed pixel layout. The clear button empties the text and then reruns the search with
        ''' that empty text.
        ''' </summary>
        Public Sub New()
            _texto.SetBounds(8, 8, 300, 24)
            _btPesquisar.SetBounds(316, 8, 90, 24)
            _btLimpar.SetBounds(412, 8, 90, 24)
            _resultados.SetBounds(8, 40, 600, 300)
            _btDescarregar.SetBounds(8, 348, 120, 24)
            Controls.AddRange(New System.Windows.Forms.Control() {_texto, _btPesquisar, _btLimpar, _resultados, _btDescarregar})
            AddHandler _btPesquisar.Click, Sub() Pesquisar()
            AddHandler _btLimpar.Click, Sub()
                                            _texto.Text = ""
                                            Pesquisar()
                                        End Sub
            AddHandler _btDescarregar.Click, Sub() Descarregar()
        End Sub

        ''' <summary>The templates of the legends, text box, check box and buttons (search, clear, download).</summary>
        Public Sub SetCustomTemplate(template As String, legendas As String, texto As String, checkBox As String, pesquisar As String, limpar As String, descarregar As String)
            CustomTemplate = template
            _texto.CustomTemplate = texto
            _btPesquisar.CustomTemplate = pesquisar
            _btLimpar.CustomTemplate = limpar
            _btDescarregar.CustomTemplate = descarregar
        End Sub

        ''' <summary>Loads the list (when asked to refresh) and shows the manuals of the applications that match the initial text.</summary>
        Public Sub PopulateForm(csvPath As String, manuaisPath As String, aplicacoes As List(Of AppItem), Optional pesquisarLogo As Boolean = False, Optional textoPesquisaInicial As String = "")
            _csvPath = csvPath
            _manuaisPath = manuaisPath
            _aplicacoes = If(aplicacoes, New List(Of AppItem))
            ' The file is read only on the first call or after _NeedRefresh is set. Later calls
            ' reuse the cached list even when given a different csvPath.
            If _NeedRefresh Then
                _manuais = Manual.Ler(csvPath)
                _NeedRefresh = False
            End If
            _texto.Text = If(textoPesquisaInicial, "")
            ' With an initial text or pesquisarLogo, the manuals are filtered by the text;
            ' otherwise every manual of the applications is shown unfiltered.
            If pesquisarLogo OrElse _texto.Text <> "" Then Pesquisar() Else Mostrar(Daplicacoes())
        End Sub

        ''' <summary>
        ''' A manual with an empty Aplicacao belongs to every application. Any other manual matches
        ''' an application by its ToString, ignoring case, so Aplicacao "alunos" matches an item
        ''' shown as "Alunos".
        ''' </summary>
        Private Function Daplicacoes() As IEnumerable(Of Manual)
            Dim nomes = _aplicacoes.Select(Function(a) a.ToString()).ToList()
            Return _manuais.Where(Function(m) m.Aplicacao = "" OrElse nomes.Any(Function(n) String.Equals(n, m.Aplicacao, StringComparison.OrdinalIgnoreCase)))
        End Function

        ''' <summary>
        ''' Narrows the application manuals to those that Manual.Corresponde accepts for the current
        ''' text.
        ''' </summary>
        Private Sub Pesquisar()
            Mostrar(Daplicacoes().Where(Function(m) m.Corresponde(_texto.Text)))
        End Sub

        ''' <summary>
        ''' Replaces the list, ordered by title. The items are the Manual objects themselves, so
        ''' SelectedItem gives the manual back in Descarregar.
        ''' </summary>
        Private Sub Mostrar(manuais As IEnumerable(Of Manual))
            _resultados.Items.Clear()
            For Each m In manuais.OrderBy(Function(x) x.Titulo)
                _resultados.Items.Add(m)
            Next
        End Sub

        ''' <summary>Sends the chosen manual's file, from the manuals folder, as the host sent a file: to the download folder.</summary>
        Private Sub Descarregar()
            Dim m = TryCast(_resultados.SelectedItem, Manual)
            If m Is Nothing Then Return
            ' A null folder is taken as "", so the file name alone is used as the path.
            Dim caminho = Path.Combine(If(_manuaisPath, ""), m.Ficheiro)
            ' A missing file shows a message box and sends nothing.
            If Not File.Exists(caminho) Then
                System.Windows.Forms.MessageBox.Show("O manual " & m.Ficheiro & " não existe.")
                Return
            End If
            ' The whole file is read into memory and sent as a PDF under its own file name.
            Global.InovarMais.Core.Web.Downloads.SaveDownload(File.ReadAllBytes(caminho), m.Ficheiro, DownloadContentType.PDF)
        End Sub
    End Class

    ''' <summary>The manuals of the list file, to choose the one whose custom keywords are edited; Gravar writes the list.</summary>
    Public Class GerirCustomKeywords
        Inherits UserControl

        ''' <summary>
        ''' Raised by Editar with the chosen manual and the sorted keyword suggestions.
        ''' </summary>
        Public Event EditarManual(manual As Manual, sugestoes As IEnumerable(Of String))

        Private ReadOnly _lista As New ListBox()
        Private ReadOnly _btEditar As New Button() With {.Text = "Editar"}
        Private _manuais As New List(Of Manual)
        Private _csvPath As String

        ''' <summary>True when the list file can be written.</summary>
        Public ReadOnly Property CanSave As Boolean
            Get
                ' With no path the list cannot be saved. An existing file must not be read-only,
                ' and a new file needs its folder to exist.
                If String.IsNullOrEmpty(_csvPath) Then Return False
                If File.Exists(_csvPath) Then Return (File.GetAttributes(_csvPath) And FileAttributes.ReadOnly) = 0
                Return Directory.Exists(Path.GetDirectoryName(_csvPath))
            End Get
        End Property

        Public Sub New()
            _lista.SetBounds(8, 8, 600, 300)
            _btEditar.SetBounds(8, 316, 90, 24)
            Controls.AddRange(New System.Windows.Forms.Control() {_lista, _btEditar})
            AddHandler _btEditar.Click, Sub() Editar()
            AddHandler _lista.DoubleClick, Sub() Editar()
        End Sub

        Public Sub SetCustomTemplate(template As String, estilo As String, legendas As String, aviso As String, pesquisar As String, limpar As String, icone As ResourceHandle)
            CustomTemplate = template
            _btEditar.CustomTemplate = pesquisar
        End Sub

        Public Sub PopulateForm(csvPath As String)
            _csvPath = csvPath
            ' Reads the file on every call, which discards changes from ActualizaManual that
            ' Gravar has not yet written.
            _manuais = Manual.Ler(csvPath)
            Mostrar()
        End Sub

        Private Sub Mostrar()
            _lista.Items.Clear()
            For Each m In _manuais.OrderBy(Function(x) x.Titulo)
                _lista.Items.Add(m)
            Next
        End Sub

        ''' <summary>Asks for the chosen manual to be edited, suggesting the keywords of every manual.</summary>
        Private Sub Editar()
            Dim m = TryCast(_lista.SelectedItem, Manual)
            If m Is Nothing Then Return
            ' Pools the standard and custom keywords of every manual, removes exact duplicates
            ' (case-sensitive) and sorts the result.
            Dim sugestoes = _manuais.SelectMany(Function(x) x.Keywords.Concat(x.CustomKeywords)).Distinct().OrderBy(Function(x) x).ToList()
            RaiseEvent EditarManual(m, sugestoes)
        End Sub

        ''' <summary>Takes the edited manual (by file) in place of the listed one.</summary>
        Public Sub ActualizaManual(manual As Manual)
            ' Matches on Ficheiro, case-sensitive, and appends a manual whose file is not listed.
            ' The change stays in memory until Gravar.
            Dim i = _manuais.FindIndex(Function(x) x.Ficheiro = manual.Ficheiro)
            If i >= 0 Then _manuais(i) = manual Else _manuais.Add(manual)
            Mostrar()
        End Sub

        ''' <summary>Writes the list file; False when it cannot be written.</summary>
        Public Function Gravar() As Boolean
            ' Writes the whole list, including every manual replaced or added by ActualizaManual.
            If Not CanSave Then Return False
            Manual.Gravar(_csvPath, _manuais)
            Return True
        End Function
    End Class

    ''' <summary>The custom keywords of one manual: add (typed or suggested) and remove; Gravar hands the manual back.</summary>
    Public Class EditarCustomKeywords
        Inherits UserControl

        ''' <summary>
        ''' AlterouKeywords fires after each add or remove; GravouKeywords is raised by Gravar.
        ''' </summary>
        Public Event AlterouKeywords()
        Public Event GravouKeywords(manual As Manual)

        Private ReadOnly _legenda As New Label()
        Private ReadOnly _aviso As New Label()
        Private ReadOnly _texto As New TextBox()
        Private ReadOnly _sugestoes As New ComboBox()
        Private ReadOnly _keywords As New ListBox()
        Private ReadOnly _btAdicionar As New Button() With {.Text = "Adicionar"}
        Private ReadOnly _btApagar As New Button() With {.Text = "Apagar"}
        Private _manual As Manual

        Public Sub New()
            _legenda.SetBounds(8, 8, 390, 20)
            _texto.SetBounds(8, 32, 250, 24)
            _sugestoes.SetBounds(8, 60, 250, 24)
            _btAdicionar.SetBounds(266, 32, 90, 24)
            _keywords.SetBounds(8, 92, 250, 250)
            _btApagar.SetBounds(266, 92, 90, 24)
            _aviso.SetBounds(8, 348, 390, 20)
            Controls.AddRange(New System.Windows.Forms.Control() {_legenda, _texto, _sugestoes, _btAdicionar, _keywords, _btApagar, _aviso})
            AddHandler _btAdicionar.Click, Sub() Adicionar()
            AddHandler _btApagar.Click, Sub() Apagar()
        End Sub

        Public Sub SetCustomTemplate(template As String, legendas As String, aviso As String, texto As String, comboBox As String, listBox As String, adicionar As String, apagar As String)
            CustomTemplate = template
            _legenda.CustomTemplate = legendas
            _aviso.CustomTemplate = aviso
            _texto.CustomTemplate = texto
            _sugestoes.CustomTemplate = comboBox
            _keywords.CustomTemplate = listBox
            _btAdicionar.CustomTemplate = adicionar
            _btApagar.CustomTemplate = apagar
        End Sub

        ''' <summary>
        ''' Keeps a reference to the manual, while the list shows its custom keywords. The manual
        ''' itself changes only in Gravar, and the suggestions are replaced on each call.
        ''' </summary>
        Public Sub PopulateForm(manual As Manual, Optional sugestoes As IEnumerable(Of String) = Nothing)
            _manual = manual
            Text = manual.Titulo
            _legenda.Text = manual.Titulo
            _keywords.Items.Clear()
            For Each k In manual.CustomKeywords
                _keywords.Items.Add(k)
            Next
            _sugestoes.Items.Clear()
            If sugestoes IsNot Nothing Then
                For Each s In sugestoes
                    _sugestoes.Items.Add(s)
                Next
            End If
        End Sub

        Private Sub Adicionar()
            ' Typed text takes precedence over the selected suggestion, and both are trimmed.
            Dim k = If(_texto.Text.Trim() <> "", _texto.Text.Trim(), If(_sugestoes.SelectedItem, "").ToString().Trim())
            ' An empty keyword, or one already listed (exact, case-sensitive match), is skipped
            ' without raising the event.
            If k = "" OrElse _keywords.Items.Contains(k) Then Return
            _keywords.Items.Add(k)
            _texto.Text = ""
            RaiseEvent AlterouKeywords()
        End Sub

        Private Sub Apagar()
            ' With nothing selected nothing is removed and no event fires.
            If _keywords.SelectedItem Is Nothing Then Return
            _keywords.Items.Remove(_keywords.SelectedItem)
            RaiseEvent AlterouKeywords()
        End Sub

        ''' <summary>Puts the listed keywords in the manual and hands it back through GravouKeywords.</summary>
        Public Function Gravar() As Boolean
            ' Returns False before PopulateForm has set a manual.
            If _manual Is Nothing Then Return False
            ' Replaces the custom keywords with the list in its displayed order. The same Manual
            ' object is handed on, so anyone holding it already sees the change.
            _manual.CustomKeywords = _keywords.Items.Cast(Of Object)().Select(Function(x) x.ToString()).ToList()
            RaiseEvent GravouKeywords(_manual)
            Return True
        End Function
    End Class

End Namespace
