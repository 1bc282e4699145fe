Namespace VESTCavityStructure975

    ''' <summary>
    ''' A 1-based list of cavity structures (the members of a footprint, the cavities of a
    ''' command). Add takes an optional key; a non-empty key must be unique.
    ''' </summary>
    Public Class CCavityStructs
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of CCavityStructure)
        Private ReadOnly m_Keys As New List(Of String)

        Public Sub Add(ByVal item As CCavityStructure, Optional ByVal key As String = "")
            If item Is Nothing Then Throw New ArgumentNullException("item")
            If Not String.IsNullOrEmpty(key) AndAlso m_Keys.Contains(key) Then
                Throw New ArgumentException("The key """ & key & """ is already used.", "key")
            End If
            m_Items.Add(item)
            m_Keys.Add(If(key, ""))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>The structure at index (1 to Count).</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As CCavityStructure
            Get
                If index < 1 OrElse index > m_Items.Count Then Throw New IndexOutOfRangeException("Index " & index & " is outside 1 to " & m_Items.Count & ".")
                Return m_Items(index - 1)
            End Get
        End Property

        ''' <summary>The structure added under key.</summary>
        Default Public ReadOnly Property Item(ByVal key As String) As CCavityStructure
            Get
                Dim i As Integer = If(String.IsNullOrEmpty(key), -1, m_Keys.IndexOf(key))
                If i < 0 Then Throw New ArgumentException("No structure has the key """ & key & """.", "key")
                Return m_Items(i)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

End Namespace
