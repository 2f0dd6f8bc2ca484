<Assembly: Skater_NET_Obfuscator_02052011215102(ik:="assembly")>

''' <summary>
''' DerivataDaMarcata declares no attribute itself; the attribute test expects it to inherit this
''' one.
''' </summary>
<Skater_NET_Obfuscator_02052011215102(ik:="base")> Public Class Marcata
End Class

Public Class DerivataDaMarcata
    Inherits Marcata
End Class

' Serializable, but not a type the binder lets through.
<Serializable()> Public Class DerivataSerializzabile
    Inherits Serializza
End Class

''' <summary>
''' Unlike DerivataSerializzabile this subclass has no Serializable attribute, and SaveFailures
''' expects saving it to return False.
''' </summary>
Public Class NonSerializzabile
    Inherits Serializza
End Class

Public Class SerializzaTests
    ''' <summary>
    ''' xUnit creates a new instance per test, so each test gets its own random folder under the
    ''' temp path.
    ''' </summary>
    Private ReadOnly Cartella As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>
    ''' Asserting success here means a test only ever gets the path of a save that reported True.
    ''' </summary>
    Private Function Salvata(dati As Serializza) As String
        Dim nomeFile = Path.Combine(Cartella, "impostazioni.bin")
        Assert.True(dati.Serializzazione(dati, nomeFile))
        Return nomeFile
    End Function

    <Fact> Public Sub SaveWritesTheFile()
        Assert.True(New FileInfo(Salvata(New Serializza)).Length > 0)
    End Sub

    <Fact> Public Sub LoadGivesBackEveryValue()
        ' Each integer property gets a different value, so a mix-up between fields fails the array
        ' comparison below.
        Dim dati As New Serializza With {.It = New Point(10, -20), .Immagine = New Size(800, 600), .Intt = 1, .Intero = 2,
            .Int = 3, .tm = 4, .pr = 5, .DataOra = New Date(2011, 5, 2, 21, 51, 2), .Booleano = True, .Bool = True}
        Dim letta = dati.DeSerializzazione(Salvata(dati))
        Assert.Equal(New Point(10, -20), letta.It)
        Assert.Equal(New Size(800, 600), letta.Immagine)
        Assert.Equal({1, 2, 3, 4, 5}, {letta.Intt, letta.Intero, letta.Int, letta.tm, letta.pr})
        Assert.Equal(New Date(2011, 5, 2, 21, 51, 2), letta.DataOra)
        Assert.True(letta.Booleano AndAlso letta.Bool)
    End Sub

    <Fact> Public Sub LoadRefusesWhatIsNotASettingsFile()
        Dim lettore As New Serializza
        Dim spazzatura = Path.Combine(Cartella, "spazzatura.bin")
        File.WriteAllBytes(spazzatura, {1, 2, 3, 4, 5, 6, 7, 8})
        ' Loading unreadable bytes or a refused type is expected to give Nothing, while a missing
        ' file must still throw.
        Assert.Null(lettore.DeSerializzazione(spazzatura))
        Assert.Null(lettore.DeSerializzazione(Salvata(New DerivataSerializzabile)))
        Assert.Throws(Of FileNotFoundException)(Function() lettore.DeSerializzazione(Path.Combine(Cartella, "manca.bin")))
    End Sub

    <Fact> Public Sub SaveFailures()
        Dim dati As New NonSerializzabile
        Assert.False(dati.Serializzazione(dati, Path.Combine(Cartella, "non.bin")))
        ' A missing folder is expected to throw rather than return False as an unsaveable object
        ' does.
        Assert.Throws(Of DirectoryNotFoundException)(Function() dati.Serializzazione(dati, Path.Combine(Cartella, "manca", "x.bin")))
    End Sub

    <Fact> Public Sub AttributeMarksClassesAndTheAssembly()
        ' Attribute.GetCustomAttribute searches base classes by default, so the value set on
        ' Marcata is found here.
        Dim ereditato = CType(Attribute.GetCustomAttribute(GetType(DerivataDaMarcata), GetType(Skater_NET_Obfuscator_02052011215102)), Skater_NET_Obfuscator_02052011215102)
        Assert.Equal("base", ereditato.ik)
        Dim assembly = CType(Attribute.GetCustomAttribute(GetType(Marcata).Assembly, GetType(Skater_NET_Obfuscator_02052011215102)), Skater_NET_Obfuscator_02052011215102)
        Assert.Equal("assembly", assembly.ik)
    End Sub
End Class
