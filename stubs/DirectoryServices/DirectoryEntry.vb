' Stands in for System.DirectoryServices (DirectoryEntry and its property and child collections) on
' Windows, over the domain stand-in's store.
Imports System.Collections
Imports System.Linq

Namespace System.DirectoryServices

    ''' <summary>
    ''' An entry of the directory by its ADsPath. It binds at first use, so a path to nothing fails
    ''' only when the entry is read.
    ''' </summary>
    Public Class DirectoryEntry
        Implements IDisposable

        Private mPath As String
        Private mAds As AdsObject

        Public Sub New(ByVal path As String)
            mPath = path
        End Sub

        ''' <summary>Wraps an ADSI object, such as one that a group's Members gives.</summary>
        Public Sub New(ByVal adsObject As Object)
            mAds = DirectCast(adsObject, AdsObject)
            mPath = mAds.Where.Text()
        End Sub

        Friend ReadOnly Property Ads() As AdsObject
            Get
                If mAds Is Nothing Then mAds = AdsObject.Bind(mPath)
                Return mAds
            End Get
        End Property

        Public ReadOnly Property Path() As String
            Get
                Return mPath
            End Get
        End Property

        ''' <summary>The relative name, such as "CN=Ann Lee"; the account name under WinNT.</summary>
        Public ReadOnly Property Name() As String
            Get
                Return Ads.Name
            End Get
        End Property

        Public ReadOnly Property SchemaClassName() As String
            Get
                Return Ads.ClassName
            End Get
        End Property

        Public ReadOnly Property Parent() As DirectoryEntry
            Get
                Return New DirectoryEntry(Ads.Parent)
            End Get
        End Property

        Public ReadOnly Property Properties() As PropertyCollection
            Get
                Return New PropertyCollection(Ads)
            End Get
        End Property

        Public ReadOnly Property Children() As DirectoryEntries
            Get
                Return New DirectoryEntries(Ads)
            End Get
        End Property

        ''' <summary>The ADSI object; it shares this entry's property cache.</summary>
        Public ReadOnly Property NativeObject() As Object
            Get
                Return Ads
            End Get
        End Property

        Public Sub CommitChanges()
            Ads.SetInfo()
        End Sub

        ''' <summary>Calls a method of the ADSI object, such as a group's Members.</summary>
        Public Function Invoke(ByVal methodName As String, ByVal ParamArray args() As Object) As Object
            Return CallByName(Ads, methodName, CallType.Method, If(args, New Object() {}))
        End Function

        Public Sub MoveTo(ByVal newParent As DirectoryEntry)
            Ads.Moved(DirectoryStore.Move(Ads.Where.Dn, newParent.Ads.Where.Dn))
            mPath = Ads.Where.Text()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DirectoryEntries
        Implements IEnumerable

        Private ReadOnly mAds As AdsObject

        Friend Sub New(ByVal ads As AdsObject)
            mAds = ads
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mAds.Children().Select(Function(c) New DirectoryEntry(CObj(c))).GetEnumerator()
        End Function

        ''' <summary>Deletes a child entry, which must have no children of its own.</summary>
        Public Sub Remove(ByVal entry As DirectoryEntry)
            Dim dn As String = entry.Ads.Where.Dn
            If Not mAds.Children().Any(Function(c) DirectoryStore.SameDn(c.Where.Dn, dn)) Then
                Throw DirectoryStore.AdsError(DirectoryStore.E_NO_SUCH_OBJECT, "There is no such object on the server.")
            End If
            DirectoryStore.Delete(dn)
        End Sub
    End Class

    Public Class PropertyCollection
        Private ReadOnly mAds As AdsObject

        Friend Sub New(ByVal ads As AdsObject)
            mAds = ads
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyValueCollection
            Get
                Return New PropertyValueCollection(mAds, propertyName)
            End Get
        End Property

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return mAds.Values(propertyName).Count > 0
        End Function
    End Class

    ''' <summary>The cached values of one property; changes reach the store on CommitChanges.</summary>
    Public Class PropertyValueCollection
        Private ReadOnly mAds As AdsObject
        Private ReadOnly mName As String

        Friend Sub New(ByVal ads As AdsObject, ByVal name As String)
            mAds = ads
            mName = name
        End Sub

        ''' <summary>Nothing, the one value, or an array of all values.</summary>
        Public Property Value() As Object
            Get
                Dim v As List(Of Object) = mAds.Values(mName)
                If v.Count = 0 Then Return Nothing
                Return If(v.Count = 1, v(0), v.ToArray())
            End Get
            Set(ByVal value As Object)
                Dim v As List(Of Object) = mAds.Values(mName)
                v.Clear()
                If TypeOf value Is Array AndAlso Not TypeOf value Is Byte() Then
                    v.AddRange(DirectCast(value, Array).Cast(Of Object)())
                ElseIf value IsNot Nothing Then
                    v.Add(value)
                End If
                mAds.Changed(mName)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return mAds.Values(mName)(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return mAds.Values(mName).Count
            End Get
        End Property

        Public Function Add(ByVal value As Object) As Integer
            mAds.Values(mName).Add(value)
            mAds.Changed(mName)
            Return Count - 1
        End Function

        Public Sub Clear()
            mAds.Values(mName).Clear()
            mAds.Changed(mName)
        End Sub
    End Class

End Namespace
