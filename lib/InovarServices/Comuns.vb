Imports System.ComponentModel

Namespace InovarServices

    ''' <summary>How teaching is organised for a class or a print bar.</summary>
    Public Enum ModalidadeDeEnsino
        ''' <summary>No modality named: the regular school, which print bars show by default.</summary>
        NaoDefinido = 0
        Regular = 0
        Profissional = 2
        CursosProfissionais = 2
        EFA = 3
        EnsinoFormacaoDeAdultos = 3
        EnsinoBasico = 0
        EnsinoPrescolarBasico = 0
        JS_CJ_SP = 0
    End Enum

    ''' <summary>How a student's name is printed.</summary>
    Public Enum FormatoNomeAluno
        Completo = 0
        Abreviado = 1
        Omitido = 2
    End Enum

    ''' <summary>Outcome of a validation, with the message to show when it fails.</summary>
    Partial Public Class ValidationResult
        Public Property IsValid As Boolean
        Public Property Message As String = ""

        Public Sub New()
        End Sub

        Public Sub New(isValid As Boolean, message As String)
            Me.IsValid = isValid
            Me.Message = If(message, "")
        End Sub

        Public Shared Function ValidResult() As ValidationResult
            Return New ValidationResult(True, "")
        End Function

        Public Shared Function NotValidResult(message As String) As ValidationResult
            Return New ValidationResult(False, message)
        End Function
    End Class

    ''' <summary>A student and one of his enrolments.</summary>
    Partial Public Class IdsAlunoMatricula
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer

        Public Sub New()
        End Sub

        Public Sub New(idAluno As Integer, idMatricula As Integer)
            Me.IdAluno = idAluno
            Me.IdMatricula = idMatricula
        End Sub
    End Class

    ''' <summary>A grade band: values from Minimo to Maximo get the Descricao.</summary>
    Partial Public Class ClassesNotas
        Public Property Id As Integer
        Public Property Minimo As Double
        Public Property Maximo As Double
        Public Property Descricao As String
    End Class

    Public Module Extensions
        ''' <summary>True when the sequence exists and holds at least one item.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function HasItems(Of T)(source As IEnumerable(Of T)) As Boolean
            Return source IsNot Nothing AndAlso source.Any()
        End Function

        Public Function HasItems(source As IEnumerable) As Boolean
            If source Is Nothing Then Return False
            Return source.GetEnumerator().MoveNext()
        End Function

        ''' <summary>The address of the user's machine for a screen of the program (called through the module: the control extension is Core's).</summary>
        Public Function GetCallerIP(c As Gizmox.WebGUI.Forms.Control) As String
            Return InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(c)
        End Function

        ''' <summary>The identity-card number held in a citizen-card number (called through the module).</summary>
        Public Function TryGetBIFromCC(text As String) As String
            Return InovarMais.Core.Extensions.StringExtMore.TryGetBIFromCC(text)
        End Function
    End Module

    ''' <summary>
    ''' The program's optional parts that this school has installed, read from table subsistema
    ''' (one row per part, by code, with its active flag).
    ''' </summary>
    Public NotInheritable Class SubSistema
        Private Sub New()
        End Sub

        ''' <summary>The active flag of each installed part, by upper-case code; read once, until Init.Refresh.</summary>
        Private Shared _ativos As Dictionary(Of String, Boolean)
        Private Shared ReadOnly _lock As New Object

        ''' <summary>The loading of the installed parts.</summary>
        Public NotInheritable Class Init
            Private Sub New()
            End Sub

            ''' <summary>Reads table subsistema again, so that changes made since are seen.</summary>
            Public Shared Sub Refresh()
                Dim dc As New Dictionary(Of String, Boolean)
                For Each r As DataRow In Db.Q("SELECT codigo, ativo FROM subsistema").Rows
                    dc(Db.Str(r, "codigo").ToUpperInvariant()) = Db.B(r, "ativo")
                Next
                SyncLock _lock
                    _ativos = dc
                End SyncLock
            End Sub
        End Class

        Private Shared Function Ativos() As Dictionary(Of String, Boolean)
            SyncLock _lock
                If _ativos IsNot Nothing Then Return _ativos
            End SyncLock
            Init.Refresh()
            SyncLock _lock
                Return _ativos
            End SyncLock
        End Function

        Private Shared Function Tem(codigo As String) As Boolean
            Dim v As Boolean
            Return Ativos().TryGetValue(codigo.ToUpperInvariant(), v) AndAlso v
        End Function

        ''' <param name="incluiInativo">True also counts the professional part when it is installed but switched off.</param>
        Public Shared Function TemProfissional(Optional incluiInativo As Boolean = False) As Boolean
            If incluiInativo Then
                Return Ativos().ContainsKey("PROFISSIONAL")
            End If
            Return Tem("PROFISSIONAL")
        End Function

        Public Shared Function TemEfa() As Boolean
            Return Tem("EFA")
        End Function

        Public Shared Function TemRecorrente() As Boolean
            Return Tem("RECORRENTE")
        End Function

        Public Shared Function TemPessoal() As Boolean
            Return Tem("PESSOAL")
        End Function

        Public Shared Function TemSase() As Boolean
            Return Tem("SASE")
        End Function

        Public Shared Function TemSaseTruncatura() As Boolean
            Return Tem("SASETRUNCATURA")
        End Function

        Public Shared Function ELicenciatura() As Boolean
            Return Tem("LICENCIATURA")
        End Function
    End Class

    ''' <summary>The country the program runs for, from the setting "Pais" of the settings file.</summary>
    Public NotInheritable Class Culture
        Private Sub New()
        End Sub

        Public Enum Country
            ND = 0
            PT = 1
            Portugal = 1
            AO = 2
            AGO = 2
            Angola = 2
            CaboVerde = 3
        End Enum

        Public Shared Function GetCountry() As Country
            Dim valor As String = System.Configuration.ConfigurationManager.AppSettings("Pais")
            If String.IsNullOrWhiteSpace(valor) Then Return Country.PT
            Dim c As Country
            If [Enum].TryParse(valor.Trim(), True, c) Then Return c
            Return Country.ND
        End Function

        ''' <summary>The school year that starts in the given calendar year, as "2023/2024".</summary>
        Public Shared Function GetSchoolYear(ano As Integer) As String
            Return String.Format("{0}/{1}", ano, ano + 1)
        End Function
    End Class

End Namespace

Namespace InovarServices
    ''' <summary>Marks a report button that reads personal data: its use is logged and needs the sensitive-data permission.</summary>
    Public Interface IHaveDadosSensiveis
    End Interface
End Namespace
