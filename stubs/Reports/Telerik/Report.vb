' Stand-in for the Telerik Reporting library (Telerik.Reporting.Report): the report renderer is not rebuilt.
' A report here is only a titled table: DocumentName is the page title and DataSource a DataTable whose
' columns and rows ButtonTelerik writes out when the page is published. No layout engine.
Imports System.ComponentModel

Namespace Telerik.Reporting

    Public Class Report
        Inherits Component

        ''' <summary>Title of the page.</summary>
        Public Property DocumentName As String = ""

        ''' <summary>The page's rows: a DataTable (its column names are the header).</summary>
        Public Property DataSource As Object
    End Class

End Namespace
