Imports Gizmox.WebGUI.Forms

Namespace InovarMais.Core.Shared

    ''' <summary>
    ''' A panel with a title bar over its content: expanded it shows the content below the title,
    ''' collapsed only the title; a click on the title expands or collapses it.
    ''' </summary>
    Public Class ExpandablePanel
        Inherits UserControl

        ''' <summary>Height of the title bar, in pixels.</summary>
        Public TITLE_SIZE As Integer = 24

        Private ReadOnly _titulo As New Label()
        Private ReadOnly _conteudo As New Panel()
        Private _alturaConteudo As Integer
        Private _expandido As Boolean = True

        Public Sub New()
            _titulo.Dock = DockStyle.Top
            _conteudo.Dock = DockStyle.Fill
            Controls.Add(_conteudo)
            Controls.Add(_titulo)
            AddHandler _titulo.Click, Sub() SetIsExpanded(Not _expandido)
        End Sub

        ''' <summary>Shows the title, expanded.</summary>
        Public Sub PopulateForm(titulo As String)
            SetTitulo(titulo)
            SetIsExpanded(True)
        End Sub

        Public Sub SetTitulo(titulo As String)
            _titulo.Text = titulo
        End Sub

        ''' <summary>Puts the control in the content, which takes its height.</summary>
        Public Sub AddControl(control As Gizmox.WebGUI.Forms.Control)
            Dim c = DirectCast(control, System.Windows.Forms.Control)
            _alturaConteudo = c.Height
            _conteudo.Controls.Add(c)
            c.Dock = System.Windows.Forms.DockStyle.Fill
            SetIsExpanded(_expandido)
        End Sub

        Public Sub SetIsExpanded(expandido As Boolean)
            _expandido = expandido
            _titulo.Height = TITLE_SIZE
            _conteudo.Visible = expandido
            Height = TITLE_SIZE + If(expandido, _alturaConteudo, 0)
        End Sub

    End Class

End Namespace
