' Reuses the P036 report under its own button, P036b, with a new tooltip, and sets the inherited
' ComRecuperacaoFaltas flag to True.
Imports InovarMais.Core.Web.Extensions

''' <summary>
''' P036b - MAPA DE ASSIDUIDADE
''' </summary>
''' <remarks></remarks>
Public Class P036b

    Inherits P036

    Private _DisciplinasTodosAnos As Boolean = False

    Private _send As Boolean = True


    Private _pdf As Byte()

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(nomeMenu As String)
        MyBase.New(nomeMenu)

        NomeOriginalBotao = "P036b"

        ' The button text is recomputed after NomeOriginalBotao is set to P036b, replacing the
        ' text set during the base constructor.
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)


        ' Reescrever o ToolTip
        ButtonToolTip = "Mapa de Faltas do Aluno (com recuperação de faltas)"

        ComRecuperacaoFaltas = True

    End Sub


End Class
