Imports System.Reflection

'*************************************************************************
'
' Class: AssemblyInfo
'
' This class exposes the values in the version and description resources
' that were set for this assembly.
'*************************************************************************
Public Class AssemblyInfo
    Private myType As Type

    Public Sub New()
        ' Get type info. for the program this class is built into
        myType = GetType(AssemblyInfo)
    End Sub

    ' Assembly's "attributes"
    Public ReadOnly Property AsmName() As String
        Get
            Return myType.Assembly.GetName().Name.ToString()
        End Get
    End Property

    Public ReadOnly Property AsmFQName() As String
        Get
            Return myType.Assembly.GetName().FullName.ToString()
        End Get
    End Property

    Public ReadOnly Property CodeBase() As String
        Get
            Return myType.Assembly.CodeBase
        End Get
    End Property

    Public ReadOnly Property Copyright() As String
        Get
            Dim attributeTargetType As Type = GetType(System.Reflection.AssemblyCopyrightAttribute)
            Dim attribute As System.Reflection.AssemblyCopyrightAttribute

            Dim myAttributes() As Object = myType.Assembly.GetCustomAttributes(attributeTargetType, False)
            attribute = CType(myAttributes(0), System.Reflection.AssemblyCopyrightAttribute)
            Return attribute.Copyright
        End Get
    End Property

    Public ReadOnly Property BuildDate() As String
        Get
            Dim attributeTargetType As Type = GetType(System.Reflection.AssemblyTrademarkAttribute)
            Dim attribute As System.Reflection.AssemblyTrademarkAttribute

            Dim myAttributes() As Object = myType.Assembly.GetCustomAttributes(attributeTargetType, False)
            attribute = CType(myAttributes(0), System.Reflection.AssemblyTrademarkAttribute)
            Return attribute.Trademark
        End Get
    End Property

    Public ReadOnly Property Company() As String
        Get
            Dim attributeTargetType As Type = GetType(System.Reflection.AssemblyCompanyAttribute)
            Dim attribute As System.Reflection.AssemblyCompanyAttribute

            Dim myAttributes() As Object = myType.Assembly.GetCustomAttributes(attributeTargetType, False)
            attribute = CType(myAttributes(0), System.Reflection.AssemblyCompanyAttribute)
            Return attribute.Company
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Dim attributeTargetType As Type = GetType(System.Reflection.AssemblyDescriptionAttribute)
            Dim attribute As System.Reflection.AssemblyDescriptionAttribute

            Dim myAttributes() As Object = myType.Assembly.GetCustomAttributes(attributeTargetType, False)
            attribute = CType(myAttributes(0), System.Reflection.AssemblyDescriptionAttribute)
            Return attribute.Description
        End Get
    End Property

    Public ReadOnly Property Product() As String
        Get
            Dim attributeTargetType As Type = GetType(System.Reflection.AssemblyProductAttribute)
            Dim attribute As System.Reflection.AssemblyProductAttribute

            Dim myAttributes() As Object = myType.Assembly.GetCustomAttributes(attributeTargetType, False)
            attribute = CType(myAttributes(0), System.Reflection.AssemblyProductAttribute)
            Return attribute.Product
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Dim attributeTargetType As Type = GetType(System.Reflection.AssemblyTitleAttribute)

            Dim myAttributes() As Object = myType.Assembly.GetCustomAttributes(attributeTargetType, False)
            Dim attribute As System.Reflection.AssemblyTitleAttribute = CType(myAttributes(0), System.Reflection.AssemblyTitleAttribute)
            Return attribute.Title
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return myType.Assembly.GetName().Version.ToString()
        End Get
    End Property
End Class
