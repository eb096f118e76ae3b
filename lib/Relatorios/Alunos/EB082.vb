' Layout Relatorios.Alunos.EB082: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report built from a Construtor given at construction and a row collection given through
    ''' AddSource.
    ''' </summary>
    Public Class EB082
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB082"
            DocumentName = "EB082"
        End Sub

        ''' <summary>
        ''' After the parameterless constructor sets the names, the Construtor goes to Recebe under
        ''' "oConstrutor".
        ''' </summary>
        Public Sub New(oConstrutor As Global.Relatorios.Alunos.EB082.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "oConstrutor", oConstrutor)
        End Sub

        ''' <summary>
        ''' The list is typed Object, so nothing here checks that it holds Formula rows. It goes to
        ''' AcrescentaDados under "list".
        ''' </summary>
        Public Sub AddSource(list As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "list", list)
        End Sub

        Public Class Construtor

            Public Property DataFim As String
            Public Property DataInicio As String
            Public Property Disciplina As String
            Public Property Docente As String
            Public Property Grupo As String
            Public Property IDRelatorio As String
        End Class

        ''' <summary>
        ''' Plain auto-properties. Assistidas is not derived from Aulas and Faltas here; it holds
        ''' what the caller sets, and unset counts stay 0.
        ''' </summary>
        Public Class Formula

            Public Property Numero As Integer
            Public Property NomeAluno As String
            Public Property Turma As String
            Public Property Aulas As Integer
            Public Property Faltas As Integer
            Public Property Assistidas As Integer
        End Class
    End Class

End Namespace
