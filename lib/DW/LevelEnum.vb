Namespace DW

    ''' <summary>
    ''' A school year of the warehouse. Its ID is the school year's key (pk_nomeanoescolar): 1 to 3 for
    ''' pre-school (3, 4 and 5 years old), 5 to 16 for the regular years 1 to 12 (the year n is n + 4),
    ''' 18 to 20 for the vocational courses, 42 to 45 for the CEF courses and 110 to 112 for the
    ''' professional years 10 to 12. All lists them in school order.
    ''' </summary>
    Public NotInheritable Class LevelEnum

        Public ReadOnly Property ID As Integer
        Public ReadOnly Property NomeReduzido As String
        Public ReadOnly Property NomeLongo As String
        Public ReadOnly Property NivelDeEnsino As NivelDeEnsino

        ''' <summary>
        ''' The constructor is private, so the shared fields below are the only instances. Code
        ''' compares levels by reference and never by value, since Equals is not overridden here.
        ''' </summary>
        Private Sub New(id As Integer, nomeReduzido As String, nomeLongo As String, nivel As NivelDeEnsino)
            Me.ID = id
            Me.NomeReduzido = nomeReduzido
            Me.NomeLongo = nomeLongo
            Me.NivelDeEnsino = nivel
        End Sub

        ''' <summary>
        ''' Shared field initializers run in textual order, so every level must be declared above
        ''' All. Otherwise All and the group arrays would hold Nothing in its place.
        ''' </summary>
        Public Shared ReadOnly Pre3 As New LevelEnum(1, "Pré 3", "Pré-Escolar 3 anos", NivelDeEnsino.PreEscolar)
        Public Shared ReadOnly Pre4 As New LevelEnum(2, "Pré 4", "Pré-Escolar 4 anos", NivelDeEnsino.PreEscolar)
        Public Shared ReadOnly Pre5 As New LevelEnum(3, "Pré 5", "Pré-Escolar 5 anos", NivelDeEnsino.PreEscolar)
        Public Shared ReadOnly Y1 As New LevelEnum(5, "1º", "1º Ano", NivelDeEnsino.PrimeiroCiclo)
        Public Shared ReadOnly Y2 As New LevelEnum(6, "2º", "2º Ano", NivelDeEnsino.PrimeiroCiclo)
        Public Shared ReadOnly Y3 As New LevelEnum(7, "3º", "3º Ano", NivelDeEnsino.PrimeiroCiclo)
        Public Shared ReadOnly Y4 As New LevelEnum(8, "4º", "4º Ano", NivelDeEnsino.PrimeiroCiclo)
        Public Shared ReadOnly Y5 As New LevelEnum(9, "5º", "5º Ano", NivelDeEnsino.SegundoCiclo)
        Public Shared ReadOnly Y6 As New LevelEnum(10, "6º", "6º Ano", NivelDeEnsino.SegundoCiclo)
        Public Shared ReadOnly Y7 As New LevelEnum(11, "7º", "7º Ano", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly Y8 As New LevelEnum(12, "8º", "8º Ano", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly Y9 As New LevelEnum(13, "9º", "9º Ano", NivelDeEnsino.TerceiroCiclo)
        ''' <summary>
        ''' CEF (42 to 45) and vocational (18 to 20) keys fall between the regular years' keys. The
        ''' order of All, not the ID, decides what comes between two levels.
        ''' </summary>
        Public Shared ReadOnly CEF_1 As New LevelEnum(42, "CEF T1", "CEF Tipo 1", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly CEF_2 As New LevelEnum(43, "CEF T2", "CEF Tipo 2", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly CEF_3 As New LevelEnum(44, "CEF T3", "CEF Tipo 3", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly CEF_4 As New LevelEnum(45, "CEF T4", "CEF Tipo 4", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly Voc1 As New LevelEnum(18, "Voc 1", "Vocacional 1º Ano", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly Voc2 As New LevelEnum(19, "Voc 2", "Vocacional 2º Ano", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly Voc3 As New LevelEnum(20, "Voc 3", "Vocacional 3º Ano", NivelDeEnsino.TerceiroCiclo)
        Public Shared ReadOnly Y10 As New LevelEnum(14, "10º", "10º Ano", NivelDeEnsino.Secundario)
        Public Shared ReadOnly Y11 As New LevelEnum(15, "11º", "11º Ano", NivelDeEnsino.Secundario)
        Public Shared ReadOnly Y12 As New LevelEnum(16, "12º", "12º Ano", NivelDeEnsino.Secundario)
        ''' <summary>
        ''' Professional years get their own keys (110 to 112) and level Secundario, the same as Y10
        ''' to Y12. MinimoNotaMerito therefore treats them alike.
        ''' </summary>
        Public Shared ReadOnly Y10Pro As New LevelEnum(110, "10º Pro", "10º Ano Profissional", NivelDeEnsino.Secundario)
        Public Shared ReadOnly Y11Pro As New LevelEnum(111, "11º Pro", "11º Ano Profissional", NivelDeEnsino.Secundario)
        Public Shared ReadOnly Y12Pro As New LevelEnum(112, "12º Pro", "12º Ano Profissional", NivelDeEnsino.Secundario)

        ''' <summary>
        ''' The position in this array is what GetLevelsBetween uses. Inserting a level changes
        ''' which levels fall inside existing ranges.
        ''' </summary>
        Public Shared ReadOnly All As LevelEnum() = {Pre3, Pre4, Pre5, Y1, Y2, Y3, Y4, Y5, Y6, Y7, Y8, Y9,
            CEF_1, CEF_2, CEF_3, CEF_4, Voc1, Voc2, Voc3, Y10, Y11, Y12, Y10Pro, Y11Pro, Y12Pro}
        Public Shared ReadOnly AnosPre As LevelEnum() = {Pre3, Pre4, Pre5}
        Public Shared ReadOnly AnosCEF As LevelEnum() = {CEF_1, CEF_2, CEF_3, CEF_4}
        Public Shared ReadOnly AnosVocacional As LevelEnum() = {Voc1, Voc2, Voc3}
        ''' <summary>
        ''' Holds both regular and professional secondary years, so a caller that wants only one
        ''' kind must filter it.
        ''' </summary>
        Public Shared ReadOnly AnosSecundario As LevelEnum() = {Y10, Y11, Y12, Y10Pro, Y11Pro, Y12Pro}

        ''' <summary>The year of this key, or Nothing when no year has it.</summary>
        Public Shared Function GetLevelByID(id As Integer) As LevelEnum
            ' A linear search over All. An unknown key, such as 4 or 17, returns Nothing, so
            ' callers must check before using the result.
            Return All.FirstOrDefault(Function(x) x.ID = id)
        End Function

        ''' <summary>The years from primeiro to ultimo, both included, in school order.</summary>
        Public Shared Function GetLevelsBetween(primeiro As LevelEnum, ultimo As LevelEnum) As IEnumerable(Of LevelEnum)
            ' IndexOf finds only the shared instances themselves. Nothing, or any level outside
            ' All, gives -1, and the method then returns an empty array.
            Dim a = Array.IndexOf(All, primeiro)
            Dim b = Array.IndexOf(All, ultimo)
            If a < 0 OrElse b < 0 Then Return New LevelEnum() {}
            ' Argument order doesn't matter; the result is always in All's order. Example: (Y10,
            ' Y9) gives indices 19 and 11, so it skips 11 and takes 9: Y9, CEF_1 to CEF_4, Voc1 to
            ' Voc3, Y10.
            Return All.Skip(Math.Min(a, b)).Take(Math.Abs(b - a) + 1)
        End Function

        ''' <summary>The least mean for the merit board: 16.5 where grades go from 0 to 20 (secondary), else 4.</summary>
        Public ReadOnly Property MinimoNotaMerito As Double
            Get
                ' Only level Secundario gets 16.5. Every other level, pre-school included, gets
                ' 4.0.
                Return If(NivelDeEnsino = NivelDeEnsino.Secundario, 16.5, 4.0)
            End Get
        End Property

        ''' <summary>
        ''' String conversion gives the long name, for example "10º Ano Profissional", not the short
        ''' one.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return NomeLongo
        End Function

    End Class

End Namespace
