Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions
    Public Module ObjectExt

        ''' <summary>
        ''' A real deep copy by reflection: every field of the object graph is copied, nested lists
        ''' and private or non-serializable types included. Strings, types and delegates are shared.
        ''' </summary>
        <Extension>
        Public Function DeepClone(Of T)(obj As T) As T
            ' The seen map, shared by the whole recursion, maps each original reference to its
            ' copy. Shared references therefore stay shared, and cycles end instead of recursing
            ' forever.
            Return DirectCast(CloneValue(obj, New Dictionary(Of Object, Object)(New ReferenceComparer())), T)
        End Function

        ''' <summary>
        ''' Disposes the object when it is IDisposable, ignoring errors; otherwise does nothing.
        ''' </summary>
        <Extension>
        Public Sub TryDispose(obj As Object)
            ' Any exception from Dispose is swallowed, so callers never learn that disposal
            ' failed.
            Try
                Dim d = TryCast(obj, IDisposable)
                If d IsNot Nothing Then d.Dispose()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' MemberwiseClone is protected, so it is fetched once by reflection to shallow-copy any
        ''' object.
        ''' </summary>
        Private ReadOnly MemberwiseCloneMethod As MethodInfo = GetType(Object).GetMethod("MemberwiseClone", BindingFlags.Instance Or BindingFlags.NonPublic)

        Private Function IsShared(t As Type) As Boolean
            ' Types returned as they are rather than copied: immutable values, plus MemberInfo
            ' (which includes Type) and delegates.
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date) OrElse
                GetType(MemberInfo).IsAssignableFrom(t) OrElse GetType([Delegate]).IsAssignableFrom(t)
        End Function

        Private Function CloneValue(o As Object, seen As Dictionary(Of Object, Object)) As Object
            If o Is Nothing Then Return Nothing
            Dim t As Type = o.GetType()
            If IsShared(t) Then Return o
            Dim copy As Object = Nothing
            If seen.TryGetValue(o, copy) Then Return copy

            ' Array.Clone makes the shallow copy. It is recorded before the elements are walked,
            ' so an element that points back at the array gets the copy.
            If t.IsArray Then
                Dim a = DirectCast(o, Array)
                Dim c = DirectCast(a.Clone(), Array)
                seen(o) = c
                If Not IsShared(t.GetElementType()) Then
                    ' Splits the flat index i into one index per dimension, last dimension
                    ' fastest. Example for a 2x3 array: i = 4 gives ix(1) = 4 Mod 3 = 1 and r = 1,
                    ' then ix(0) = 1, so element (1,1).
                    Dim ix(a.Rank - 1) As Integer
                    For i As Integer = 0 To a.Length - 1
                        Dim r As Integer = i
                        For dimension As Integer = a.Rank - 1 To 0 Step -1
                            Dim len As Integer = a.GetLength(dimension)
                            ix(dimension) = a.GetLowerBound(dimension) + r Mod len
                            r \= len
                        Next
                        c.SetValue(CloneValue(a.GetValue(ix), seen), ix)
                    Next
                End If
                Return c
            End If

            copy = MemberwiseCloneMethod.Invoke(o, Nothing)
            ' Only reference copies are recorded, and before their fields are walked, so a field
            ' leading back to o receives copy.
            If Not t.IsValueType Then seen(o) = copy
            Dim current As Type = t
            ' Each type up the chain is read with DeclaredOnly because a derived type's GetFields
            ' does not return its base classes' private fields.
            While current IsNot Nothing
                For Each f As FieldInfo In current.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    If IsShared(f.FieldType) Then Continue For
                    f.SetValue(copy, CloneValue(f.GetValue(o), seen))
                Next
                current = current.BaseType
            End While
            Return copy
        End Function

        Private Class ReferenceComparer
            Implements IEqualityComparer(Of Object)

            ''' <summary>
            ''' Compares identity, so objects that are equal by an Equals override still get
            ''' separate copies.
            ''' </summary>
            Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return x Is y
            End Function

            Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return RuntimeHelpers.GetHashCode(obj)
            End Function
        End Class

    End Module
End Namespace
