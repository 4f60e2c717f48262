' Stores AccessToken objects in a private Dictionary keyed by AccessTokenKey and exposes them
' through IDictionary, plus overloads that address an entry by an ID and secret pair. The pair
' overloads walk Keys and compare the ID and Secret fields directly. For the indexer, CheckKey
' returns either the stored key instance or a new one. Lookups, counts, adds by key and
' enumeration pass straight to the dictionary.
Imports System.Collections
Imports System.Collections.Generic

Friend NotInheritable Class AccessTokenCollection
    Implements IDictionary(Of AccessTokenKey, AccessToken)

    ''' <summary>
    ''' Backing store for every entry; all reads, counts and enumeration come from it.
    ''' </summary>
    Private _tokens As New Dictionary(Of AccessTokenKey, AccessToken)


    Private Sub System_Collections_Generic_ICollection_Add(ByVal item As KeyValuePair(Of AccessTokenKey, AccessToken)) Implements ICollection(Of KeyValuePair(Of AccessTokenKey, AccessToken)).Add

    End Sub

    Public Sub Clear() Implements IDictionary(Of AccessTokenKey, AccessToken).Clear

    End Sub

    ''' <summary>
    ''' Matches on item.Key alone; item.Value is not compared.
    ''' </summary>
    Private Function System_Collections_Generic_ICollection_Contains(ByVal item As KeyValuePair(Of AccessTokenKey, AccessToken)) As Boolean Implements ICollection(Of KeyValuePair(Of AccessTokenKey, AccessToken)).Contains
        Return Me._tokens.ContainsKey(item.Key)
    End Function

    Private Sub System_Collections_Generic_ICollection_CopyTo(ByVal array As KeyValuePair(Of AccessTokenKey, AccessToken)(), ByVal arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of AccessTokenKey, AccessToken)).CopyTo

    End Sub

    Private ReadOnly Property System_Collections_Generic_ICollection_IsReadOnly() As Boolean Implements ICollection(Of KeyValuePair(Of AccessTokenKey, AccessToken)).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Private Function System_Collections_Generic_ICollection_Remove(ByVal item As KeyValuePair(Of AccessTokenKey, AccessToken)) As Boolean Implements ICollection(Of KeyValuePair(Of AccessTokenKey, AccessToken)).Remove
        Return False
    End Function

    Private Function System_Collections_IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me._tokens.GetEnumerator()
    End Function

    Public Function ContainsKey(ByVal key As AccessTokenKey) As Boolean Implements IDictionary(Of AccessTokenKey, AccessToken).ContainsKey
        Return Me._tokens.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Linear scan over Keys comparing the ID and Secret fields with VB string equality, so it
    ''' finds an entry even when a different AccessTokenKey instance was used to store it.
    ''' </summary>
    Public Function ContainsKey(ByVal s_id As String, ByVal s_secret As String) As Boolean
        For Each k As AccessTokenKey In Keys
            If k.ID = s_id AndAlso k.Secret = s_secret Then
                Return True
            End If
        Next
        Return False
    End Function

    Public ReadOnly Property Count() As Integer Implements ICollection(Of KeyValuePair(Of AccessTokenKey, AccessToken)).Count
        Get
            Return Me._tokens.Count
        End Get
    End Property

    ''' <summary>
    ''' Dictionary.Add throws ArgumentException when the dictionary already holds an equal key.
    ''' </summary>
    Public Sub Add(ByVal key As AccessTokenKey, ByVal value As AccessToken) Implements IDictionary(Of AccessTokenKey, AccessToken).Add
        Me._tokens.Add(key, value)
    End Sub

    ''' <summary>
    ''' Unlike the (id, secret) Item setter, this always builds a new key and does not look for a
    ''' stored key with the same ID and Secret.
    ''' </summary>
    Public Sub Add(ByVal s_id As String, ByVal s_secret As String, ByVal value As AccessToken)
        Dim o_key As New AccessTokenKey
        o_key.ID = s_id
        o_key.Secret = s_secret
        Me._tokens.Add(o_key, value)
    End Sub


    Public Default Property Item(ByVal key As AccessTokenKey) As AccessToken Implements IDictionary(Of AccessTokenKey, AccessToken).Item
        Get
            Return Me._tokens(key)
        End Get
        Set(ByVal value As AccessToken)
            Me._tokens(key) = value
        End Set
    End Property

    ''' <summary>
    ''' The getter looks up the key returned by CheckKey, so with no stored match it queries a newly
    ''' built key. The setter replaces the value under a matching stored key instance, or adds a new
    ''' entry under a fresh key when no stored key has that ID and Secret.
    ''' </summary>
    Public Default Property Item(ByVal s_id As String, ByVal s_secret As String) As AccessToken
        Get
            Return Me._tokens(CheckKey(s_id, s_secret))
        End Get
        Set(ByVal value As AccessToken)
            Me._tokens(CheckKey(s_id, s_secret)) = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the first stored key whose ID and Secret both equal the arguments, otherwise a new,
    ''' unstored key carrying them. Each call walks all keys, so cost grows with Count.
    ''' </summary>
    Private Function CheckKey(ByVal s_id As String, ByVal s_secret As String) As AccessTokenKey
        For Each k As AccessTokenKey In Keys
            If k.ID = s_id AndAlso k.Secret = s_secret Then
                Return k
            End If
        Next
        Dim key As New AccessTokenKey
        key.ID = s_id
        key.Secret = s_secret
        Return key
    End Function

    ''' <summary>
    ''' Returns the dictionary's live key collection, which reflects later adds and removes rather
    ''' than a snapshot.
    ''' </summary>
    Public ReadOnly Property Keys() As ICollection(Of AccessTokenKey) Implements IDictionary(Of AccessTokenKey, AccessToken).Keys
        Get
            Return Me._tokens.Keys
        End Get
    End Property

    Public Function Remove(ByVal key As AccessTokenKey) As Boolean Implements IDictionary(Of AccessTokenKey, AccessToken).Remove
        Return Me._tokens.Remove(key)
    End Function

    Public Function TryGetValue(ByVal key As AccessTokenKey, ByRef value As AccessToken) As Boolean Implements IDictionary(Of AccessTokenKey, AccessToken).TryGetValue
        Return Me._tokens.TryGetValue(key, value)
    End Function

    Public ReadOnly Property Values() As ICollection(Of AccessToken) Implements IDictionary(Of AccessTokenKey, AccessToken).Values
        Get
            Return Me._tokens.Values
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of AccessTokenKey, AccessToken)) Implements IEnumerable(Of KeyValuePair(Of AccessTokenKey, AccessToken)).GetEnumerator
        Return Me._tokens.GetEnumerator()
    End Function
End Class
