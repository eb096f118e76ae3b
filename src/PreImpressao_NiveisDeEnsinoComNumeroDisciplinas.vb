Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarServices.EnsinoBasico

''' <summary>
''' Rows come only from OpcionalMethod, and each row's Tag holds the NivelEnsino that Print reads
''' back.
''' </summary>
Public Class PreImpressao_NiveisDeEnsinoComNumeroDisciplinas
    Implements ImPrePrintable

    ''' <summary>
    ''' Fails when no level is ticked or a ticked level has a blank or non-numeric subject count. An
    ''' empty list means the choices are accepted.
    ''' </summary>
    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim thereAtLeastOne As Boolean = False

        For Each row As DataGridViewRow In DG.Rows
            If row.Cells(dgtNivel.Index).Value = True Then
                thereAtLeastOne = True
                'Abaixo valida se o numero de disciplinas foi inserido.
                Dim CorrectDisciplinas As Boolean = False

                ' Nothing is tested first so ToString is never called on an empty cell.
                If Not IsNothing(row.Cells(dgtDisciplinas.Index).Value) AndAlso Not StringExt.NullOrEmpty(row.Cells(dgtDisciplinas.Index).Value.ToString) AndAlso Integer.TryParse(row.Cells(dgtDisciplinas.Index).Value.ToString, Nothing) Then
                    CorrectDisciplinas = True
                End If


                If Not CorrectDisciplinas Then
                    Return New List(Of String) From {"Escolha pelo menos um nível de ensino e insira o número de disciplinas que o mesmo deve ter."}
                End If
            End If
        Next

        If Not thereAtLeastOne Then
            Return New List(Of String) From {"Escolha pelo menos um nível de ensino e insira o número de disciplinas que o mesmo deve ter."}
        End If

        Return New List(Of String)
    End Function
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod


        'Código legacy, acredito que era uma forma de
        'definir quais os níveis que poderiam ser
        'escolhidos.
        'O foco dessa alteração era símplesmente adicionar
        'a contagem de disciplinas de cada nível.
        'portanto os niveis disponíveis não foram alterados.

        If param.Count = 0 OrElse TypeOf param(0) IsNot NivelEnsino Then
            ' Rows are added only when the first element is a NivelEnsino. Otherwise the grid
            ' stays empty and BadDataOn always fails.
            Return
        End If

        For Each p In param
            Dim niv As NivelEnsino = CType(p, NivelEnsino)
            ' Rows start unticked with an empty count. Tag keeps the enum, so the shown
            ' description is never parsed back.
            DG.Rows.Add(Enums.GetDescription(niv), False, "")
            DG.LastRow.Tag = p
        Next

    End Sub

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim _niveisEnsinoComDisciplinas As New Dictionary(Of NivelEnsino, Integer)
        For Each row As DataGridViewRow In DG.Rows
            If row.Cells(dgtNivel.Index).Value = True And row.Cells(dgtDisciplinas.Index).Value.ToString.Length > 0 Then
                ' Keys come from row.Tag, so a level passed twice to OpcionalMethod makes Add
                ' throw.
                _niveisEnsinoComDisciplinas.Add(CType(row.Tag, NivelEnsino), CInt(row.Cells(dgtDisciplinas.Index).Value))
            End If
        Next
        ' Unticked levels are left out of the dictionary rather than stored with zero.
        opcoes.NiveisEnsinoDisciplinas = _niveisEnsinoComDisciplinas
    End Sub
End Class
