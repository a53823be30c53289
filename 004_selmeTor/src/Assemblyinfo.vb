Public Class AssemblyInfo
    '...Here we create a single Type object variable that is meant to represent
    '   any type declared in the executable assembly that we are interested in.
    '   We can get all the other type info we need from this one object...
    Private myType As Type

    Sub New()
        '...We are going to have this class inspect a very specific form
        '   in our project and tailor the class's attributes accordingly...
        myType = GetType(frmAbout)
    End Sub

    Public ReadOnly Property AsmName() As String
        Get
            Dim name = myType.Assembly.GetName()
            AsmName = name.Name.ToString()
        End Get
    End Property

    Public ReadOnly Property AsmFQName() As String
        Get
            Dim name = myType.Assembly.GetName()
            AsmFQName = name.FullName.ToString()
        End Get
    End Property
    '...The CodeBase property from the Assembly object will give the
    '   location of the executable assembly...
    Public ReadOnly Property CodeBase() As String
        Get

            CodeBase = myType.Assembly.CodeBase
        End Get
    End Property
    '...These properties get their values from the assembly attributes.
    '   We use the GetCustomAttributes method to give us access to the
    '   property values that we want, taking the first element of the
    '   returned array...
    Public ReadOnly Property Copyright() As String
        Get
            Dim attributes() As Object = myType.Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyCopyrightAttribute), False)
            Dim myAttribute As System.Reflection.AssemblyCopyrightAttribute = CType(attributes(0), System.Reflection.AssemblyCopyrightAttribute)
            Copyright = myAttribute.Copyright
        End Get
    End Property
    Public ReadOnly Property Company() As String
        Get
            Dim attributes() As Object = myType.Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyCompanyAttribute), False)
            Dim myAttribute As System.Reflection.AssemblyCompanyAttribute = CType(attributes(0), System.Reflection.AssemblyCompanyAttribute)
            Company = myAttribute.Company
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Dim attributes() As Object = myType.Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyDescriptionAttribute), False)
            Dim myAttribute As System.Reflection.AssemblyDescriptionAttribute = CType(attributes(0), System.Reflection.AssemblyDescriptionAttribute)
            Description = myAttribute.Description
        End Get
    End Property
    Public ReadOnly Property Product() As String
        Get
            Dim attributes() As Object = myType.Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)
            Dim myAttribute As System.Reflection.AssemblyProductAttribute = CType(attributes(0), System.Reflection.AssemblyProductAttribute)
            Product = myAttribute.Product
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Dim attributes() As Object = myType.Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyTitleAttribute), False)
            Dim myAttribute As System.Reflection.AssemblyTitleAttribute = CType(attributes(0), System.Reflection.AssemblyTitleAttribute)
            Title = myAttribute.Title
        End Get
    End Property
    Public ReadOnly Property Version() As String
        Get
            Version = myType.Assembly.GetName.Version.ToString()
        End Get
    End Property
End Class
