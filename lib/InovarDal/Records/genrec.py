#!/usr/bin/env python3
"""Writes a DAL record class (SubSonic ActiveRecord) in the style of lib/InovarDal/Records.
usage: genrec.py OUT NAMESPACE CLASS TABLE PROVIDER PK COL:TYPE[:h] ...   (TYPE: int,str,bool,date,dec; h = HasValue member)"""
import sys
out, ns, cls, table, prov, pk = sys.argv[1:7]
cols = [c.split(':') for c in sys.argv[7:]]
vb = {'int': ('Integer', 'Int32'), 'str': ('String', 'String'), 'bool': ('Boolean', 'Boolean'), 'date': ('Date', 'DateTime'), 'dec': ('Decimal', 'Decimal')}
L = []
a = L.append
a(f"' Record class of the table {table} (generated from the table's columns that the program uses).")
a("Imports SubSonic\n")
a(f"Namespace {ns}")
a("    <Serializable>")
a(f"    Public Partial Class {cls}")
a(f"        Inherits ActiveRecord(Of {cls})\n")
a("        Private Shared _schema As TableSchema.Table\n")
a("        Public Sub New()\n            MarkNew()\n        End Sub\n")
a("        Public Sub New(keyID As Object)\n            LoadByKey(keyID)\n        End Sub\n")
a("        Public Sub New(columnName As String, columnValue As Object)\n            LoadByParam(columnName, columnValue)\n        End Sub\n")
a("        Public Shared ReadOnly Property Schema As TableSchema.Table\n            Get\n                If _schema Is Nothing Then")
a(f'                    Dim t As New TableSchema.Table("{table}", "{prov}")')
a(f'                    t.AddColumn("{pk}", DbType.Int32, True, True)')
for c in cols:
    a(f'                    t.AddColumn("{c[0]}", DbType.{vb[c[1]][1]})')
a("                    _schema = t\n                End If\n                Return _schema\n            End Get\n        End Property\n")
a("        Public Overrides Function GetSchema() As TableSchema.Table\n            Return Schema\n        End Function\n")
for c in [[pk, 'int']] + cols:
    n, t = c[0], vb[c[1]][0]
    a(f"        Public Property {n} As {t}\n            Get\n                Return GetColumnValue(Of {t})(Columns.{n})\n            End Get\n            Set(value As {t})\n                SetColumnValue(Columns.{n}, value)\n            End Set\n        End Property\n")
    if len(c) > 2 and 'h' in c[2]:
        a(f"        Public ReadOnly Property {n}HasValue As Boolean\n            Get\n                Return HasColumnValue(Columns.{n})\n            End Get\n        End Property\n")
    a(f'        Public Shared ReadOnly Property {n}Column As TableSchema.TableColumn\n            Get\n                Return Schema.GetColumn("{n}")\n            End Get\n        End Property\n')
a("        Public NotInheritable Class Columns")
for c in [[pk]] + cols:
    a(f'            Public Const {c[0]} As String = "{c[0]}"')
a("        End Class\n")
a("    End Class\n")
a("End Namespace")
open(out, 'w', encoding='utf-8').write('\n'.join(L) + '\n')
