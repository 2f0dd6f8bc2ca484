' Holds window and display settings in public fields, each also reachable through a property with
' a different name, and saves or loads a whole settings object as a binary file. Serializzazione
' writes the object it is passed, not Me, by serializing into memory first and then copying into
' the file. DeSerializzazione reads the file from its start through a binder that limits which
' type names may be resolved, and returns Nothing on any failure during reading.
Namespace AFH
''' <summary>
''' BinaryFormatter needs the Serializable attribute, and it stores this class's fields, not its
''' properties.
''' </summary>
<Serializable()> Public Class Serializza
    Public SetHash As Integer
    Public fupdates As Integer
    Public fWinState As Integer
    Public theme As Integer
    Public priority As Integer
    Public Data As Date
    Public SetRow As Boolean
    Public Setgrid As Boolean
    Public SetSize As Size
    Public setlocation As Point

    ''' <summary>
    ''' Each property below only reads or writes one field, so either name changes the same stored
    ''' value.
    ''' </summary>
    Public Property It As Point
        Get
            Return setlocation
        End Get
        Set(value As Point)
            setlocation = value
        End Set
    End Property


    Public Property Intt As Integer
        Get
            Return SetHash
        End Get
        Set(ByVal value As Integer)
            SetHash = value
        End Set
    End Property

    Public Property pr As Integer
        Get
            Return priority
        End Get
        Set(ByVal value As Integer)
            priority = value
        End Set
    End Property

    Public Property tm As Integer
        Get
            Return theme
        End Get
        Set(ByVal value As Integer)
            theme = value
        End Set
    End Property

    Public Property Int As Integer
        Get
            Return fWinState
        End Get
        Set(ByVal value As Integer)
            fWinState = value
        End Set
    End Property

    Public Property Intero As Integer
        Get
            Return fupdates
        End Get
        Set(ByVal value As Integer)
            fupdates = value
        End Set
    End Property

    Public Property DataOra As Date
        Get
            Return Data
        End Get
        Set(ByVal value As Date)
            Data = value
        End Set
    End Property

    Public Property Booleano As Boolean
        Get
            Return SetRow
        End Get
        Set(ByVal value As Boolean)
            SetRow = value
        End Set
    End Property

    Public Property Bool As Boolean
        Get
            Return Setgrid
        End Get
        Set(ByVal value As Boolean)
            Setgrid = value
        End Set
    End Property

    Public Property Immagine As Size
        Get
            Return SetSize
        End Get
        Set(ByVal value As Size)
            SetSize = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True unless serializing or writing throws. An exception from opening the file is not
    ''' caught, because the FileStream is created outside the Try.
    ''' </summary>
    Public Function Serializzazione(ByVal serData As Serializza, ByVal NomeFile As String) As Boolean
        Dim SerializzatoreBinario As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim FlussoMemoria As System.IO.MemoryStream

        Serializzazione = True
        FlussoMemoria = New System.IO.MemoryStream
        SerializzatoreBinario = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' OpenOrCreate keeps the existing contents of the file, so the length has to be reset
        ' after writing.
        Using FlussoFile As New System.IO.FileStream(NomeFile, System.IO.FileMode.OpenOrCreate)
            Try
                SerializzatoreBinario.Serialize(FlussoMemoria, serData)
                FlussoMemoria.WriteTo(FlussoFile)
                ' If the old file held 500 bytes and the new data is 300, this truncates it to
                ' 300, so no stale tail follows the new data.
                FlussoFile.SetLength(FlussoMemoria.Length)

            Catch ex As Exception
                Serializzazione = False

            Finally
                FlussoFile.Close()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns Nothing if the stream is invalid, a type is rejected or the cast fails. A missing
    ''' file throws instead, from the FileStream constructor outside the Try.
    ''' </summary>
    Public Function DeSerializzazione(ByVal NomeFile As String) As Serializza
        Using FlussoFile As New System.IO.FileStream(NomeFile, IO.FileMode.Open)
            Dim dsSerializer As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' With the binder set, every type name in the stream is resolved through BindToType.
            dsSerializer.Binder = New SerializzaBinder
            Try 'Execute a cast in the return statement
                FlussoFile.Seek(0, IO.SeekOrigin.Begin)
                Return CType(dsSerializer.Deserialize(FlussoFile), Serializza)

            Catch ex As Exception
                Return Nothing
            Finally
                FlussoFile.Close()
            End Try
        End Using
    End Function

    ' Only the types stored in a settings file may be read back.
    Private NotInheritable Class SerializzaBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Only the full type name is compared, and assemblyName is ignored. Any other name throws,
        ''' and DeSerializzazione turns that into Nothing.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(Serializza).FullName Then Return GetType(Serializza)
            If typeName = GetType(Size).FullName Then Return GetType(Size)
            If typeName = GetType(Point).FullName Then Return GetType(Point)
            Throw New System.Runtime.Serialization.SerializationException("Type not allowed: " & typeName)
        End Function
    End Class
End Class
End Namespace
