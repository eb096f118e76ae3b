' Layout Relatorios.Alunos.EB089: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB089
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB089"
            DocumentName = "EB089"
        End Sub

        ''' <summary>
        ''' Sets the names, then passes the Construtor to Recebe under "construtor".
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB089.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' The parameter is Object, so the row type is unchecked. It is passed to AcrescentaDados
        ''' under "formulas".
        ''' </summary>
        Public Sub AddSource(formulas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            Public Property DataXaY As String
            Public Property IDRelatorio As String
        End Class

        ''' <summary>
        ''' Plain auto-properties. TotalFaltas and MediaPorAluno are not computed from the other
        ''' counts here; each holds what the caller assigns and stays 0 when unset.
        ''' </summary>
        Public Class Formula

            Public Property Turma As String
            Public Property NumeroAlunos As Integer
            Public Property FaltasJustificadas As Integer
            Public Property FaltasInjustificadas As Integer
            Public Property TotalFaltas As Integer
            Public Property MediaPorAluno As Double
        End Class
    End Class

End Namespace
