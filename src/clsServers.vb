Imports System.ComponentModel

''' <summary>
''' The object of the site property grid: Loadsitedb.Loadsite fills it from a Server row, and
''' frmSitePropertyGrid saves each change to the column that the property's name picks.
''' </summary>
Public Class clsServers

    <DisplayName(PGEXCHANGEVERSION), Category("Exchange"), TypeConverter(GetType(ExchangeVersionConverter))> _
    Public Property ExchangeVersion As String
    <DisplayName(PGEXCHANGESERVER), Category("Exchange")> _
    Public Property ExchangeServer As String
    <DisplayName(PGEXCHANGEORG), Category("Exchange")> _
    Public Property ExchangeOrg As String
    <DisplayName(PGEXCHANGEGROUP), Category("Exchange")> _
    Public Property ExchangeGroup As String
    <DisplayName(PGEXCHANGESTORE), Category("Exchange")> _
    Public Property ExchangeStore As String
    <DisplayName(PGHOMESERVER), Category("Servers")> _
    Public Property HomeServer As String
    <DisplayName(PGPROFILESERVER), Category("Servers")> _
    Public Property ProfileServer As String

    ''' <summary>
    ''' Offers the Name of each Settings/PowerShell/ExVersions/versionN of Settings.xml, N from 0
    ''' to 20 as frmSitePropertyGrid searches them when it saves the choice.
    ''' </summary>
    Friend Class ExchangeVersionConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
            Dim Names As New List(Of String)
            For iX As Integer = 0 To 20
                Dim sZXML As String = XML.Read_XML_Value(strXMLFile, "Settings/PowerShell/ExVersions/version" & iX, "Name", Nothing)
                If Not String.IsNullOrEmpty(sZXML) Then Names.Add(sZXML)
            Next
            Return New StandardValuesCollection(Names)
        End Function
    End Class

End Class
