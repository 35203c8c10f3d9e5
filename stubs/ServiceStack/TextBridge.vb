' Bridge for ServiceStack.Text: the program calls ToJson/FromJson/SplitOnFirst with only "Imports ServiceStack.Text",
' but the ServiceStack.Text package (10.x) keeps them in namespace ServiceStack. These forward to the package.
Imports System.Runtime.CompilerServices

Namespace ServiceStack.Text

    Public Module TextBridge

        <Extension()> Public Function ToJson(Of T)(obj As T) As String
            Return Global.ServiceStack.StringExtensions.ToJson(obj)
        End Function

        <Extension()> Public Function FromJson(Of T)(json As String) As T
            Return Global.ServiceStack.StringExtensions.FromJson(Of T)(json)
        End Function

        <Extension()> Public Function SplitOnFirst(strVal As String, needle As String) As String()
            Return Global.ServiceStack.StringExtensions.SplitOnFirst(strVal, needle)
        End Function

    End Module

End Namespace
