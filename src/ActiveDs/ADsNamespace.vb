' Declares .NET views of existing Active Directory Service Interfaces COM interfaces, so the
' program can read and set file share, schema property and user attributes through COM interop.
' Each interface inherits IADs and declares a chosen set of members. DispId ties each member to
' its dispatch number on the COM object, and MarshalAs passes strings as BSTR and untyped values
' as variants.
Imports UAM
Imports System.Runtime.InteropServices

Namespace Global.ActiveDs
#Region "Interfaces"
  '
  ' COM Interfaces
  '


    <ComImport(), Guid("EB6DCAF0-4B83-11CF-A995-00AA006BC149")> _
    Public Interface IADsFileShare
        Inherits IADs
        <DispId(2)> ReadOnly Property Name() As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(3)> ReadOnly Property [Class]() As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(6)> ReadOnly Property Parent() As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(18)> Property Path() As <MarshalAs(UnmanagedType.BStr)> String

    End Interface

    ' Properties

    <ComImport(), Guid("C8F93DD3-4AE0-11CF-9E73-00AA004A5691")> _
 Public Interface IADsProperty
        Inherits IADs

        <DispId(18)> Property Syntax() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(21)> Property MultiValued() As Boolean

    End Interface


    <ComImport(), Guid("3E37E320-17E2-11CF-ABC4-02608C9E7553")> _
    Public Interface IADsUser
        Inherits IADs

        <DispId(9)> Sub SetInfo()
        ''' <summary>
        ''' Shadows hides any Get inherited from IADs, so calls made through IADsUser bind to
        ''' dispatch 10 and return the variant as an Object.
        ''' </summary>
        <DispId(10)> Shadows Function [Get](<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String) As <MarshalAs(UnmanagedType.Struct)> Object
        ''' <summary>
        ''' Put writes only to the object's property cache; the change reaches the directory once
        ''' SetInfo is called.
        ''' </summary>
        <DispId(11)> Sub Put(<[In]() _
                    , MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String, <[In]() _
                    , MarshalAs(UnmanagedType.Struct)> ByVal vProp As Object)

        <DispId(23)> Property FullName() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(37)> Property AccountDisabled() As Boolean

        <DispId(38)> Property AccountExpirationDate() As DateTime

        <DispId(45)> Property LoginHours() As <MarshalAs(UnmanagedType.Struct)> Object


        <DispId(61)> Property HomeDirectory() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(63)> Property Profile() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(64)> Property LoginScript() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(67)> Sub SetPassword(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal NewPassword As String)

    End Interface


#End Region
End Namespace
