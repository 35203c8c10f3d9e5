' Stand-in for the maker's InovarMais.Core.Extensions library: object, stream and table helpers
' (DeepClone, TryDispose, ToByteArray, AddRow).
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module ObjectExt

        Private ReadOnly CopiaRasa As MethodInfo =
            GetType(Object).GetMethod("MemberwiseClone", BindingFlags.Instance Or BindingFlags.NonPublic)

        ''' <summary>
        ''' A deep copy: every object reachable through the fields (public or not, of any class, serializable
        ''' or not) is copied, so changes to the copy's lists and items leave the original as it was. Shared
        ''' references and cycles are kept as in the original. Texts, types and delegates are shared.
        ''' </summary>
        <Extension()> Public Function DeepClone(Of T)(origem As T) As T
            Return DirectCast(Copia(origem, New Dictionary(Of Object, Object)(New PorReferencia())), T)
        End Function

        ''' <summary>
        ''' The plain call DeepClone(x) written inside a class (MunicipiosCentralMatriculas.vb) is bound by VB
        ''' as an extension call on Me with x as its argument; this overload serves that form: it returns a
        ''' deep copy of x (Me is not used).
        ''' </summary>
        <Extension()> Public Function DeepClone(Of TEu, T)(eu As TEu, origem As T) As T
            Return DeepClone(origem)
        End Function

        Private Function Copia(o As Object, copiados As Dictionary(Of Object, Object)) As Object
            If o Is Nothing Then Return Nothing
            Dim tipo = o.GetType()
            If Imutavel(tipo) OrElse TypeOf o Is MemberInfo OrElse TypeOf o Is [Delegate] Then Return o

            Dim ja As Object = Nothing
            If Not tipo.IsValueType AndAlso copiados.TryGetValue(o, ja) Then Return ja

            If tipo.IsArray Then
                Dim origem = DirectCast(o, Array)
                Dim novo = DirectCast(origem.Clone(), Array)
                copiados(o) = novo
                If Not Imutavel(tipo.GetElementType()) Then
                    For i = 0 To origem.Length - 1
                        Dim indices = IndicesDe(origem, i)
                        novo.SetValue(Copia(origem.GetValue(indices), copiados), indices)
                    Next
                End If
                Return novo
            End If

            ' A boxed structure is held as ValueType, not Object: VB copies a boxed structure
            ' (RuntimeHelpers.GetObjectValue) whenever an Object-typed value is passed on, and the fields
            ' set below would be lost in that copy.
            Dim copiaObj As ValueType = Nothing
            Dim copiaRef As Object = Nothing
            If tipo.IsValueType Then
                copiaObj = DirectCast(CopiaRasa.Invoke(o, Nothing), ValueType)
            Else
                copiaRef = CopiaRasa.Invoke(o, Nothing)
                copiados(o) = copiaRef
            End If
            Dim t = tipo
            While t IsNot Nothing
                For Each campo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    If Imutavel(campo.FieldType) Then Continue For
                    Dim valor = Copia(campo.GetValue(o), copiados)
                    If copiaObj IsNot Nothing Then campo.SetValue(copiaObj, valor) Else campo.SetValue(copiaRef, valor)
                Next
                t = t.BaseType
            End While
            Return If(copiaObj, copiaRef)
        End Function

        Private Function Imutavel(tipo As Type) As Boolean
            Return tipo.IsPrimitive OrElse tipo.IsEnum OrElse tipo Is GetType(String) OrElse tipo Is GetType(Decimal) OrElse
                   tipo Is GetType(DateTime) OrElse tipo Is GetType(TimeSpan) OrElse tipo Is GetType(DateTimeOffset) OrElse tipo Is GetType(Guid)
        End Function

        Private Function IndicesDe(a As Array, posicao As Integer) As Integer()
            Dim indices(a.Rank - 1) As Integer
            For d = a.Rank - 1 To 0 Step -1
                Dim comprimento = a.GetLength(d)
                indices(d) = a.GetLowerBound(d) + posicao Mod comprimento
                posicao \= comprimento
            Next
            Return indices
        End Function

        Private NotInheritable Class PorReferencia
            Implements IEqualityComparer(Of Object)
            Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return ReferenceEquals(x, y)
            End Function
            Public Overloads Function GetHashCode(o As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return RuntimeHelpers.GetHashCode(o)
            End Function
        End Class

        ''' <summary>Disposes the object when it is disposable; errors while disposing are ignored.</summary>
        <Extension()> Public Sub TryDispose(Of T)(o As T)
            Dim d = TryCast(o, IDisposable)
            If d Is Nothing Then Return
            Try
                d.Dispose()
            Catch
            End Try
        End Sub

        ''' <summary>The whole stream (from its start when it can seek) read into an array, bufferSize bytes at a time.</summary>
        <Extension()> Public Function ToByteArray(s As Stream, bufferSize As Integer) As Byte()
            If s.CanSeek Then s.Position = 0
            Dim buffer(Math.Max(bufferSize, 1) - 1) As Byte
            Using destino As New MemoryStream()
                Dim lidos = s.Read(buffer, 0, buffer.Length)
                While lidos > 0
                    destino.Write(buffer, 0, lidos)
                    lidos = s.Read(buffer, 0, buffer.Length)
                End While
                Return destino.ToArray()
            End Using
        End Function

        ''' <summary>Adds one (key, value) row to a two-column table; acceptChanges commits it at once.</summary>
        <Extension()> Public Sub AddRow(tabela As DataTable, chave As Object, valor As Object, acceptChanges As Boolean)
            Dim linha = tabela.NewRow()
            linha(0) = If(chave, DBNull.Value)
            linha(1) = If(valor, DBNull.Value)
            tabela.Rows.Add(linha)
            If acceptChanges Then linha.AcceptChanges()
        End Sub

    End Module

End Namespace
