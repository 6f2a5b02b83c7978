Imports System.IO
Imports System.Runtime.InteropServices
Imports Dalnolix.VCR
Imports Dalnolix.VCR.Entities
Imports Dalnolix.VCR.Service
Imports Xunit

Public Class VcrServiceTests

    Private Shared Function MakeFile() As VcrFile
        Dim f As New VcrFile
        f.Rutas.Add(New Ruta With {.Nombre = "Ruta Norte", .Maquinas = 0})
        f.Maquinas.Add(New Maquina With {.Nombre = "Bomba 1", .Ruta = 0, .Punto = 0})
        Dim p1 As New Punto With {.Nombre = "LA", .Numero = 1, .Direccion = Punto.EDireccion.Horizontal, .Maquina = 0, .Analisis = 0, .MedicionAceleracion = 1.5F, .MedicionVelocidad = 2.5F}
        p1.Fecha = New Date(2024, 5, 6, 7, 8, 9)
        f.Puntos.Add(p1)
        f.Puntos.Add(New Punto With {.Nombre = "LOA", .Numero = 2, .Direccion = Punto.EDireccion.Axial, .Maquina = 0, .Analisis = 2})
        Dim a1 As New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.Espectro, .Punto = 0, .Variable = Analisis.EVariable.Velocidad, .Frecuencia = 1200, .Cantidad = 3, .Promedios = 4, .KC = 0.5F}
        a1.Fecha = p1.Fecha
        Dim d1 As New AnalisisData(a1)
        d1.Datos = {New ClsWord24.Word24 With {.h = 1, .m = 2, .l = 3}, New ClsWord24.Word24 With {.h = 4}, New ClsWord24.Word24 With {.l = 9}}
        f.Analisis.Add(d1)
        ' Samples of an unmeasured analysis are not written.
        Dim d2 As New AnalisisData(New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda, .Punto = 0, .Frecuencia = 6000, .Cantidad = 2})
        d2.Datos = {New ClsWord24.Word24 With {.h = 7}, New ClsWord24.Word24 With {.h = 8}}
        f.Analisis.Add(d2)
        f.Analisis.Add(New AnalisisData(New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda, .Punto = 1, .Cantidad = 1024}))
        Return f
    End Function

    Private Shared Function ToBytes(ByVal f As VcrFile) As Byte()
        Using ms As New MemoryStream, bw As New BinaryWriter(ms)
            Assert.True(VcrService.Write(bw, f))
            Return ms.ToArray()
        End Using
    End Function

    Private Shared Function FromBytes(ByVal b() As Byte) As VcrFile
        Using br As New BinaryReader(New MemoryStream(b))
            Return VcrService.Read(br)
        End Using
    End Function

    <Fact>
    Public Sub VcdRoundTripKeepsEveryRecordAndItsSamples()
        Dim f = FromBytes(ToBytes(MakeFile()))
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
        Assert.Equal(Analisis.ETipoDeAnalisis.FFT, a1.Anl.Tipo)
        Assert.Equal(Analisis.EVariable.Velocidad, a1.Anl.Variable)
        Assert.Equal({1200, 3, 4}, {a1.Anl.Frecuencia, a1.Anl.Cantidad, a1.Anl.Promedios})
        Assert.Equal(0.5F, a1.Anl.KC)
        Assert.Equal({1, 2, 3, 4, 0, 0, 0, 0, 9}, a1.Datos.SelectMany(Function(w) {CInt(w.h), CInt(w.m), CInt(w.l)}))
        Assert.Equal(Analisis.ETipoDeAnalisis.Fdo, f.Analisis(2).Anl.Tipo)
        Assert.Equal(1, f.Analisis(2).Anl.Punto)
    End Sub

    <Fact>
    Public Sub UnmeasuredAnalysesAreWrittenWithNoSamples()
        Dim f = FromBytes(ToBytes(MakeFile()))
        Assert.Null(f.Analisis(1).Datos)
        Assert.False(f.Analisis(1).Anl.MedicionRealizada)
        ' The trailer counts 2 unmeasured waveforms, no unmeasured spectrum and 1 unmeasured point.
        Dim b = ToBytes(MakeFile())
        Assert.Equal({0, 2, 1}, Enumerable.Range(0, 3).Select(Function(i) BitConverter.ToInt32(b, b.Length - 12 + 4 * i)))
    End Sub

    <Fact>
    Public Sub VcrFileWithItsOwnTagAndNoSampleCountsReadsAsVcr()
        Dim src = MakeFile()
        Using ms As New MemoryStream, bw As New BinaryWriter(ms)
            bw.Write("ArchivoVCR".ToCharArray())
            For Each lst As IList In New IList() {src.Rutas, src.Maquinas, src.Puntos, src.Analisis.Select(Function(a) a.Anl).ToList()}
                bw.Write(lst.Count)
                For Each o In lst
                    Dim b(Marshal.SizeOf(o.GetType()) - 1) As Byte
                    Dim h = GCHandle.Alloc(b, GCHandleType.Pinned)
                    Marshal.StructureToPtr(o, h.AddrOfPinnedObject(), False)
                    h.Free()
                    bw.Write(b)
                Next
            Next
            Dim f = FromBytes(ms.ToArray())
            Assert.Equal(VcrFile.ETipoDeArchivo.VCR, f.TipoDeArchivo)
            Assert.Equal(3, f.Analisis.Count)
            Assert.Equal("LOA", f.Puntos(1).Nombre)
            Assert.Null(f.Analisis(0).Datos)
        End Using
    End Sub

    <Fact>
    Public Sub BadFilesGiveTheirErrors()
        Dim b = ToBytes(MakeFile())

        Dim wrongTag = CType(b.Clone(), Byte())
        wrongTag(7) = AscW("X"c)
        Assert.Null(FromBytes(wrongTag))
        Assert.Equal(VcrService.TipoDeErrores.TypeError, VcrService.LastError)

        Assert.Null(FromBytes(b.Take(b.Length - 20).ToArray()))
        Assert.Equal(VcrService.TipoDeErrores.ReadError, VcrService.LastError)

        ' The first analysis' sample count follows its record; make it negative.
        Dim countAt = 10 + 4 + Marshal.SizeOf(GetType(Ruta)) + 4 + Marshal.SizeOf(GetType(Maquina)) + 4 + 2 * Marshal.SizeOf(GetType(Punto)) + 4 + Marshal.SizeOf(GetType(Analisis))
        Assert.Equal(3, BitConverter.ToInt32(b, countAt))
        BitConverter.GetBytes(-1).CopyTo(b, countAt)
        Assert.Null(FromBytes(b))
        Assert.Equal(VcrService.TipoDeErrores.ReadError, VcrService.LastError)
    End Sub

End Class
