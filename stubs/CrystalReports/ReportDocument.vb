' Stand-in for CrystalDecisions.CrystalReports.Engine (the Crystal Reports engine, a report renderer, can't be
' had here): a plain report that the members 006's GUI.GReportDoc calls drive. A report file is a plain text
' file: ';' comment lines, then the SQL query whose rows the report lists; {?Name} in it takes the parameter
' Name. Formulas are kept as texts; the rows are read through ODBC with the connection string given, or
' handed over as a data table (SetDataSource).
Option Strict Off
Imports System.Data
Imports System.Data.Odbc

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class FormulaFieldDefinition
        Public Name As String = ""
        Public Text As String = ""
    End Class

    Public Class FormulaFieldDefinitions
        Inherits List(Of FormulaFieldDefinition)

        ''' <summary>The formula of that name, added when the report has none yet.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As FormulaFieldDefinition
            Get
                Dim f As FormulaFieldDefinition = Find(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase))
                If f Is Nothing Then
                    f = New FormulaFieldDefinition With {.Name = Name}
                    Add(f)
                End If
                Return f
            End Get
        End Property
    End Class

    Public Class DataDefinition
        Public ReadOnly FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class SummaryInfo
        Public ReportTitle As String = ""
    End Class

    Public Class ReportDocument
        Inherits System.ComponentModel.Component
        Public ReadOnly DataDefinition As New DataDefinition
        Public ReadOnly SummaryInfo As New SummaryInfo
        Public FileName As String = ""
        Private Query As String = ""
        Private ReadOnly Parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub Load(ByVal FileName As String)
            Me.FileName = FileName
            Dim lines As New List(Of String)
            For Each line As String In IO.File.ReadAllLines(FileName)
                If Not line.TrimStart().StartsWith(";") Then lines.Add(line)
            Next
            Query = String.Join(" ", lines).Trim()
        End Sub

        ''' <summary>The rows handed to the report (SetDataSource), which a viewer shows.</summary>
        Public ReadOnly Property Data As DataTable

        Public Sub SetDataSource(ByVal Data As DataTable)
            _Data = Data
        End Sub

        Public Sub Close()
            _Data = Nothing
        End Sub

        Public Sub SetParameterValue(ByVal Name As String, ByVal Value As Object)
            Parameters(Name) = Value
        End Sub

        ''' <summary>The rows of the report, read on the ODBC connection (DSN=...;UID=...;PWD=...); an empty login is the DSN's.</summary>
        Public Function GetRows(ByVal ConnectionString As String) As DataTable
            ConnectionString = Text.RegularExpressions.Regex.Replace(ConnectionString, "(?i)\b(UID|PWD)=;", "")
            Dim values As New List(Of Object)
            Dim sql As String = Text.RegularExpressions.Regex.Replace(Query, "\{\?(\w+)\}", Function(m)
                                                                                             values.Add(If(Parameters.ContainsKey(m.Groups(1).Value), Parameters(m.Groups(1).Value), DBNull.Value))
                                                                                             Return "?"
                                                                                         End Function)
            Dim table As New DataTable
            Using cn As New OdbcConnection(ConnectionString), cmd As New OdbcCommand(sql, cn)
                For Each v As Object In values
                    cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, v)
                Next
                cn.Open()
                Using adapter As New OdbcDataAdapter(cmd)
                    adapter.Fill(table)
                End Using
            End Using
            Return table
        End Function
    End Class
End Namespace
