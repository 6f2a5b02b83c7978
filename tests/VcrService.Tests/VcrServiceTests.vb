Imports System.IO
Imports System.Runtime.InteropServices
Imports Dalnolix.VCR
Imports Dalnolix.VCR.Entities
Imports Dalnolix.VCR.Service
Imports Xunit

Public Class VcrServiceTests

    Private Shared Function ToBytes(ByVal f As VcrFile) As Byte()
        Using ms As New MemoryStream, bw As New BinaryWriter(ms)
            ' Fails the test at once if Write reports failure.
            Assert.True(VcrService.Write(bw, f))
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Read returns Nothing on a bad file and leaves the reason in VcrService.LastError.
    ''' </summary>
    Private Shared Function FromBytes(ByVal b() As Byte) As VcrFile
        Using br As New BinaryReader(New MemoryStream(b))
            Return VcrService.Read(br)
        End Using
    End Function

    <Fact>
    Public Sub VcdRoundTripKeepsEveryRecordAndItsSamples()
        Dim f = FromBytes(ToBytes(RouteFiles.MakeFile()))
        ' LastError is shared state, so it is checked right after this test's own read.
        Assert.Equal(VcrService.TipoDeErrores.None, VcrService.LastError)
        Assert.Equal(VcrFile.ETipoDeArchivo.VCD, f.TipoDeArchivo)
        Assert.Equal("Ruta Norte", f.Rutas.Single().Nombre)
        Assert.Equal("Bomba 1", f.Maquinas.Single().Nombre)
        Assert.Equal({"LA", "LOA"}, f.Puntos.Select(Function(p) p.Nombre))
        Dim p1 = f.Puntos(0)
        Assert.True(p1.MedicionRealizada)
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), p1.Fecha)
        Assert.Equal(Punto.EDireccion.Horizontal, p1.Direccion)
        Assert.Equal(2.5F, p1.MedicionVelocidad)
        Assert.False(f.Puntos(1).MedicionRealizada)
        Assert.Equal(2, f.Puntos(1).Analisis)
        Dim a1 = f.Analisis(0)
        Assert.True(a1.Anl.MedicionRealizada)
        Assert.Equal(Analisis.ETipoDeAnalisis.Espectro, a1.Anl.Tipo)
        Assert.Equal(Analisis.EVariable.Velocidad, a1.Anl.Variable)
        Assert.Equal({1200, 3, 4}, {a1.Anl.Frecuencia, a1.Anl.Cantidad, a1.Anl.Promedios})
        Assert.Equal(0.5F, a1.Anl.KC)
        ' The three words flatten to h, m, l in order, with unset bytes reading 0.
        Assert.Equal({1, 2, 3, 4, 0, 0, 0, 0, 9}, a1.Datos.SelectMany(Function(w) {CInt(w.h), CInt(w.m), CInt(w.l)}))
        Assert.Equal(Analisis.ETipoDeAnalisis.FormaDeOnda, f.Analisis(2).Anl.Tipo)
        Assert.Equal(1, f.Analisis(2).Anl.Punto)
    End Sub

    <Fact>
    Public Sub UnmeasuredAnalysesAreWrittenWithNoSamples()
        Dim f = FromBytes(ToBytes(RouteFiles.MakeFile()))
        ' d2 held two words in memory but was never measured, so none come back.
        Assert.Null(f.Analisis(1).Datos)
        Assert.False(f.Analisis(1).Anl.MedicionRealizada)
        ' The trailer counts 2 unmeasured waveforms, no unmeasured spectrum and 1 unmeasured point.
        Dim b = ToBytes(RouteFiles.MakeFile())
        ' The last 12 bytes are three Int32 values, read at offsets Length-12, Length-8 and
        ' Length-4.
        Assert.Equal({0, 2, 1}, Enumerable.Range(0, 3).Select(Function(i) BitConverter.ToInt32(b, b.Length - 12 + 4 * i)))
    End Sub

    <Fact>
    Public Sub VcrFileWithItsOwnTagAndNoSampleCountsReadsAsVcr()
        Dim src = RouteFiles.MakeFile()
        Dim f = FromBytes(RouteFiles.VcrBytes(src))
        Assert.Equal(VcrFile.ETipoDeArchivo.VCR, f.TipoDeArchivo)
        ' The analysis records still come through in the VCR layout; only their samples are
        ' absent.
        Assert.Equal(3, f.Analisis.Count)
        Assert.Equal("LOA", f.Puntos(1).Nombre)
        Assert.Null(f.Analisis(0).Datos)
    End Sub

    <Fact>
    Public Sub BadFilesGiveTheirErrors()
        Dim b = ToBytes(RouteFiles.MakeFile())

        Dim wrongTag = CType(b.Clone(), Byte())
        ' Byte 7 lies inside the 10-character tag, so the file no longer carries its tag.
        wrongTag(7) = AscW("X"c)
        Assert.Null(FromBytes(wrongTag))
        Assert.Equal(VcrService.TipoDeErrores.TypeError, VcrService.LastError)

        ' Cutting off the last 20 bytes ends the file in the middle of a read.
        Assert.Null(FromBytes(b.Take(b.Length - 20).ToArray()))
        Assert.Equal(VcrService.TipoDeErrores.ReadError, VcrService.LastError)

        ' The first analysis' sample count follows its record; make it negative.
        Dim countAt = 10 + 4 + Marshal.SizeOf(GetType(Ruta)) + 4 + Marshal.SizeOf(GetType(Maquina)) + 4 + 2 * Marshal.SizeOf(GetType(Punto)) + 4 + Marshal.SizeOf(GetType(Analisis))
        ' 3 is a1.Cantidad, which confirms the offset before it is overwritten.
        Assert.Equal(3, BitConverter.ToInt32(b, countAt))
        BitConverter.GetBytes(-1).CopyTo(b, countAt)
        Assert.Null(FromBytes(b))
        Assert.Equal(VcrService.TipoDeErrores.ReadError, VcrService.LastError)
    End Sub

End Class
