' Layout Relatorios.Alunos.EB028d: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Every value reaches the report through Global.Relatorios.Conteudo with Me and a literal
    ''' string key, so the key is what ties a value to this instance, not the parameter name;
    ''' renaming a parameter leaves its key unchanged.
    ''' </summary>
    Public Class EB028d
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB028d"
            DocumentName = "EB028d"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so Name and DocumentName are set before the filled Construtor is
        ''' handed to Conteudo.Recebe under the key "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB028d.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' faltas is typed Object, so the compiler accepts any value; it goes to Conteudo.Recebe
        ''' under the key "faltas".
        ''' </summary>
        Public Sub SetToReport(faltas As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "faltas", faltas)
        End Sub

        ''' <summary>
        ''' Plain auto-properties with no checks; any String or Object member the caller leaves
        ''' unset stays Nothing.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As Object
            Public Property CargoAssinatura As String
            Public Property CodPostal As Object
            Public Property Concelho As String
            Public Property DataDiretorTurma As String
            Public Property DataXaY As String
            Public Property DiaSemana As Object
            Public Property DiretorTurma As Object
            Public Property EncEducacao As Object
            Public Property HoraAtendimento As Object
            Public Property IDRelatorio As String
            Public Property Legenda As Object
            Public Property Localidade As Object
            Public Property MaximoDiasFaltasPermitido As Object
            Public Property Morada As Object
            Public Property NomeAluno As Object
            Public Property NumProcesso As Object
            Public Property TotalDiasFalta As Object
            Public Property Turma As Object
        End Class

        Public Class Formula

            ''' <summary>
            ''' Data, Disciplinas and Tipo are all typed Object, so nothing here limits what a
            ''' caller stores in them.
            ''' </summary>
            Public Class Falta

                Public Property Data As Object
                Public Property Disciplinas As Object
                Public Property Tipo As Object
            End Class
        End Class
    End Class

End Namespace
