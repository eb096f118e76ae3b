' Collects the print options for a report as a dialog and hands them to the caller as one
' ConfigS03F object. The caller is expected to call PopulateForm first to choose which options are
' shown, and to set SelecionouOpcoes to receive the result. On save, the click handler reads the
' radio buttons and check boxes and asks the embedded pre-print control for the output format. It
' then packs everything into ConfigS03F, passes it to the callback, and closes the form.
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoSecundario.ImpressoesService

Public Class JConfigS03F
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' A snapshot of the dialog's choices, built once per save and given to the SelecionouOpcoes
    ''' callback.
    ''' </summary>
    Public Class ConfigS03F
        Property Estatistica As Boolean
        Property Tipo As DownloadContentType
        Property Extensao As String
        Property ComAverb As Boolean
        Property SemAverb As Boolean
        Property SemAverbPositivos As Boolean
        Property SemAverNegativos As Boolean
        Property NotasEmPontos As Boolean
        Property Alineas As Boolean
        Property Sombreado As Boolean
        Property CifPositivoComRep As Boolean
        Property FormatoNome As InovarServices.FormatoNomeAluno
        Property MostraFaltasSeExcluidoPorFaltas As Boolean
        Property MostrarCIFNegativo As Boolean
        Property MostrarFaltas As Boolean
        Property MostraLinhas As Boolean
        Property ExcelComRodape As Boolean
        Property Fase As FaseS03Ex


        ''' <summary>
        ''' Every argument is positional, and most are Boolean, so swapping two of them still
        ''' compiles but moves a setting into the wrong property. The call in btnSave_Click must
        ''' keep this exact order.
        ''' </summary>
        Public Sub New(estatistica As Boolean, tipo As DownloadContentType, extensao As String, comAverb As Boolean, semAverb As Boolean, semAverbPositivos As Boolean, semAverNegativos As Boolean,
                       notasEmPontos As Boolean, alineas As Boolean, sombreado As Boolean, cifPositivoComRep As Boolean, formatoNome As InovarServices.FormatoNomeAluno,
                       mostraFaltasSeExcluidoPorFaltas As Boolean,
                       mostrarCIFNegativo As Boolean,
                       mostrarFaltas As Boolean,
                       mostraLinhas As Boolean, excelComRodape As Boolean, fase As FaseS03Ex)
            Me.Estatistica = estatistica
            Me.Tipo = tipo
            Me.Extensao = extensao
            Me.ComAverb = comAverb
            Me.SemAverb = semAverb
            Me.SemAverbPositivos = semAverbPositivos
            Me.SemAverNegativos = semAverNegativos
            Me.NotasEmPontos = notasEmPontos
            Me.Alineas = alineas
            Me.Sombreado = sombreado
            Me.CifPositivoComRep = cifPositivoComRep
            Me.FormatoNome = formatoNome
            Me.MostraFaltasSeExcluidoPorFaltas = mostraFaltasSeExcluidoPorFaltas
            Me.MostrarCIFNegativo = mostrarCIFNegativo
            Me.MostrarFaltas = mostrarFaltas
            Me.MostraLinhas = mostraLinhas
            Me.ExcelComRodape = excelComRodape
            Me.Fase = fase
        End Sub

    End Class

    ''' <summary>
    ''' The callback is called at most once per save. If no caller has set it, the null-conditional
    ''' call skips it and the form still closes.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of ConfigS03F)


    ''' <summary>
    ''' This only changes visibility. A hidden check box keeps its Checked value, and btnSave_Click
    ''' still reads that value into the config. reportDeExames controls both the points check box
    ''' and the phase group.
    ''' </summary>
    Public Sub PopulateForm(reportDeExames As Boolean, mostraCheckBoxFaltasExcluidos As Boolean, mostraAlineas As Boolean, mostraLinhas As Boolean)
        ckbNotasEmPontos.Visible = reportDeExames
        ckbMostraFaltasExcluidos.Visible = mostraCheckBoxFaltasExcluidos
        ckbAlineas.Visible = mostraAlineas
        chkLinhas.Visible = mostraLinhas
        GroupBoxFase.Visible = reportDeExames
    End Sub

    Private Sub JConfigS03F_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim printDTO As New PrePrintDTO

        Dim formatoNome As InovarServices.FormatoNomeAluno
        ' If neither Completo nor Omitido is checked, the name format falls back to Abreviado.
        If rbtnCompleto.Checked Then
            formatoNome = InovarServices.FormatoNomeAluno.Completo
        ElseIf rbtnOmitido.Checked Then
            formatoNome = InovarServices.FormatoNomeAluno.Omitido
        Else
            formatoNome = InovarServices.FormatoNomeAluno.Abreviado
        End If

        ' Starts as Todas, so if neither phase button is checked, the report covers all phases.
        Dim selectedFase As InovarServices.EnsinoSecundario.ImpressoesService.FaseS03Ex = InovarServices.EnsinoSecundario.ImpressoesService.FaseS03Ex.Todas
        If rbtn1Fase.Checked Then
            selectedFase = InovarServices.EnsinoSecundario.ImpressoesService.FaseS03Ex.Fase01
        ElseIf rbtn2Fase.Checked Then
            selectedFase = InovarServices.EnsinoSecundario.ImpressoesService.FaseS03Ex.Fase02
        End If

        ' This must run before ConfigS03F is built, because Formato, Extensao and ExcelComRodape
        ' are read from printDTO right after this call.
        PreImpressao_PDF_DOC_Excel1.Print(printDTO)

        Dim configs As New ConfigS03F(ckbEstatistica.Checked, printDTO.Formato, printDTO.Extensao, rbtComAverbamento.Checked, ckbSemAver.Checked, ckbSemAverPositivos.Checked, ckbSemAverNegativos.Checked,
                                     ckbNotasEmPontos.Checked, ckbAlineas.Checked, ckbSombreado.Checked, ckbCIFPositivoComReprovacao.Checked, formatoNome, ckbMostraFaltasExcluidos.Checked,
                                     ckbMostrarCIFNegativo.Checked, cbxMostraFaltas.Checked, chkLinhas.Checked, printDTO.ExcelComRodape, selectedFase)

        SelecionouOpcoes?.Invoke(configs)
        ' Closing also triggers the FormClosing handler, which disposes the form as well.
        Me.Close()
        Me.Dispose()
    End Sub
End Class
