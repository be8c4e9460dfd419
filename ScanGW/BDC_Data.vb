Imports System.Xml.Serialization
Imports System.IO

Public Class BDC_CollectionSerialized

    ''' <summary>
    ''' The serializer must be a public item. It writes the data to the file specified in the
    ''' filename variable.
    ''' </summary>
    ''' <param name="bdcdata"></param>
    ''' <param name="filename"></param>
    Public Shared Sub SaveXML(bdcdata As BDC_data, filename As String)
        'First thing to do is create serialization object and make sure it is
        'correctly assigned.

        'The following code does the actual serialization and writes the selialized object
        'to the path specified by filename.
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(BDC_data))
        ' FileMode.Create overwrites an existing file.
        Using writer As Stream = New FileStream(filename, FileMode.Create)
            serializer.Serialize(writer, bdcdata)
            writer.Close()
        End Using

    End Sub

    ''' <summary>
    ''' The deserialize function must be a public function. It reads the contents of the xmlfile
    ''' specified and returns an instance of a BDC_data object
    ''' created from the file contents.
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    Public Shared Function LoadXML(filename As String) As BDC_data

        'Create an instance of the XmlSerializer specifying type.
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(BDC_data))

        'A FileStream is needed to read the XML document.
        Using DT As Stream = New FileStream(filename, FileMode.Open, FileAccess.Read)
            ' A missing file throws from the FileStream, and malformed XML throws from
            ' Deserialize.
            LoadXML = CType(serializer.Deserialize(DT), BDC_data)
            DT.Close()
        End Using
    End Function

End Class

''' <summary>
''' No constructor is declared, so the implicit public parameterless one lets XmlSerializer create
''' this class when loading.
''' </summary>
Public Class BDC_data

    Private _tcode As String
    Private _instructions As New List(Of BDCInstruction)

    Public Sub Add(program As String, dynpro As String, dynbegin As String, fnam As String, fval As String)
        _instructions.Add(New BDCInstruction(program, dynpro, dynbegin, fnam, fval))
    End Sub

    ''' <summary>
    ''' XmlSerializer writes only public read/write properties here, so AllInstructions and TCode
    ''' hold all the saved data. Setting the list to Nothing makes Add and Clear throw.
    ''' </summary>
    Public Property AllInstructions As List(Of BDCInstruction)
        Get
            Return _instructions
        End Get
        Set(ByVal value As List(Of BDCInstruction))
            _instructions = value
        End Set
    End Property

    ''' <summary>
    ''' The TCODE will be specified when the BDC is called
    ''' </summary>
    ''' <returns></returns>
    Public Property TCode As String
        Get
            Return _tcode
        End Get
        Set(ByVal value As String)
            _tcode = value
        End Set
    End Property


    Public Sub Clear()
        _instructions.Clear()
        ' The code becomes an empty string here, but it is Nothing on a new object.
        _tcode = ""
    End Sub

    Public Overrides Function ToString() As String
        Return Me.TCode
    End Function

End Class

Public Class BDCInstruction

    Private _PROGRAM As String
    Private _DYNPRO As String
    Private _DYNBEGIN As String
    Private _FNAM As String
    Private _FVAL As String

    ''' <summary>
    ''' XmlSerializer needs this empty constructor to create each instruction while loading, so keep
    ''' it.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Arguments are positional strings in the order PROGRAM, DYNPRO, DYNBEGIN, FNAM, FVAL.
    ''' Swapping two of them still compiles but stores the values in the wrong fields.
    ''' </summary>
    Public Sub New(program As String, dynpro As String, dynbegin As String, fnam As String, fval As String)
        _PROGRAM = program
        _DYNPRO = dynpro
        _DYNBEGIN = dynbegin
        _FNAM = fnam
        _FVAL = fval
    End Sub

    Public Property PROGRAM As String
        Get
            Return _PROGRAM
        End Get
        Set(ByVal value As String)
            _PROGRAM = value
        End Set
    End Property

    Public Property DYNPRO As String
        Get
            Return _DYNPRO
        End Get
        Set(ByVal value As String)
            _DYNPRO = value
        End Set
    End Property

    Public Property DYNBEGIN As String
        Get
            Return _DYNBEGIN
        End Get
        Set(ByVal value As String)
            _DYNBEGIN = value
        End Set
    End Property

    Public Property FNAM As String
        Get
            Return _FNAM
        End Get
        Set(ByVal value As String)
            _FNAM = value
        End Set
    End Property

    Public Property FVAL As String
        Get
            Return _FVAL
        End Get
        Set(ByVal value As String)
            _FVAL = value
        End Set
    End Property

End Class
