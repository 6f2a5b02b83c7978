Imports System.IO
Imports System.Runtime.InteropServices
Imports Dalnolix.VCR
Imports Dalnolix.VCR.Entities

''' <summary>Route files for the tests of the route-file service and the program.</summary>
Public Module RouteFiles

    ''' <summary>One route, one machine, a measured point with a spectrum, and an unmeasured point.</summary>
    Public Function MakeFile() As VcrFile
        Dim f As New VcrFile
        f.Rutas.Add(New Ruta With {.Nombre = "Ruta Norte", .Maquinas = 0})
        f.Maquinas.Add(New Maquina With {.Nombre = "Bomba 1", .Ruta = 0, .Punto = 0})
        ' LA is given a date and readings, and the round-trip test reads it back as measured.
        Dim p1 As New Punto With {.Nombre = "LA", .Numero = 1, .Direccion = Punto.EDireccion.Horizontal, .Maquina = 0, .Analisis = 0, .MedicionAceleracion = 1.5F, .MedicionVelocidad = 2.5F}
        p1.Fecha = New Date(2024, 5, 6, 7, 8, 9)
        f.Puntos.Add(p1)
        ' LOA's Analisis = 2 points at the third analysis, its waveform.
        f.Puntos.Add(New Punto With {.Nombre = "LOA", .Numero = 2, .Direccion = Punto.EDireccion.Axial, .Maquina = 0, .Analisis = 2})
        ' Cantidad 3 matches the three words in d1.Datos.
        Dim a1 As New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.Espectro, .Punto = 0, .Variable = Analisis.EVariable.Velocidad, .Frecuencia = 1200, .Cantidad = 3, .Promedios = 4, .KC = 0.5F}
        a1.Fecha = p1.Fecha
        Dim d1 As New AnalisisData(a1)
        ' Word24 fields left unset are 0, so these flatten in (h, m, l) order to 1,2,3, 4,0,0 and
        ' 0,0,9.
        d1.Datos = {New ClsWord24.Word24 With {.h = 1, .m = 2, .l = 3}, New ClsWord24.Word24 With {.h = 4}, New ClsWord24.Word24 With {.l = 9}}
        f.Analisis.Add(d1)
        ' Samples of an unmeasured analysis are not written.
        Dim d2 As New AnalisisData(New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda, .Punto = 0, .Frecuencia = 6000, .Cantidad = 2})
        d2.Datos = {New ClsWord24.Word24 With {.h = 7}, New ClsWord24.Word24 With {.h = 8}}
        f.Analisis.Add(d2)
        ' Together with d2, this is the second unmeasured waveform the trailer counts.
        f.Analisis.Add(New AnalisisData(New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda, .Punto = 1, .Cantidad = 1024}))
        Return f
    End Function

    ''' <summary>The file in the VCR layout: its own tag and no sample counts.</summary>
    Public Function VcrBytes(ByVal src As VcrFile) As Byte()
        ' The 10-character tag is written as plain characters with no length prefix, then each
        ' list as an Int32 count followed by its records.
        Using ms As New MemoryStream, bw As New BinaryWriter(ms)
            bw.Write("ArchivoVCR".ToCharArray())
            ' Analyses go out as bare Analisis records, with no sample counts or samples after
            ' them.
            For Each lst As IList In New IList() {src.Rutas, src.Maquinas, src.Puntos, src.Analisis.Select(Function(a) a.Anl).ToList()}
                bw.Write(lst.Count)
                For Each o In lst
                    ' Each record is copied into a byte buffer of its marshalled size.
                    Dim b(Marshal.SizeOf(o.GetType()) - 1) As Byte
                    ' The buffer is pinned so StructureToPtr can write at the array's address.
                    ' False is passed because the buffer holds no earlier structure to free.
                    Dim h = GCHandle.Alloc(b, GCHandleType.Pinned)
                    Marshal.StructureToPtr(o, h.AddrOfPinnedObject(), False)
                    h.Free()
                    bw.Write(b)
                Next
            Next
            Return ms.ToArray()
        End Using
    End Function

End Module
