' Layout family Relatorios.Alunos.EB064: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB064

    ''' <summary>
    ''' Declared at namespace level rather than nested, so callers refer to it as EB064.Construtor
    ''' next to EB064.Relatorio. Eight of its fields are Object, so they accept any value and start
    ''' as Nothing.
    ''' </summary>
    Public Class Construtor

        Public Property Ano As Object
        Public Property CargoAssinatura As String
        Public Property CodPostal As String
        Public Property Concelho As String
        Public Property DataAtual As String
        Public Property DataDetentorCargo As String
        Public Property DiaSemana As Object
        Public Property EncEducacao As Object
        Public Property HoraAtendimento As Object
        Public Property IDRelatorio As String
        Public Property Localidade As String
        Public Property Morada As String
        Public Property NomeAluno As Object
        Public Property NomeDetentorCargo As Object
        Public Property NumProcesso As Object
        Public Property Turma As Object
    End Class

    ''' <summary>
    ''' Report class for the EB064 layout.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName are "EB064", the namespace's last segment, not the class name
        ''' Relatorio.
        ''' </summary>
        Public Sub New()
            Name = "EB064"
            DocumentName = "EB064"
        End Sub

        ''' <summary>
        ''' The Construtor goes to Recebe under the key "vConstr".
        ''' </summary>
        Public Sub New(vConstr As Global.Relatorios.Alunos.EB064.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "vConstr", vConstr)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under the key "dt".
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
