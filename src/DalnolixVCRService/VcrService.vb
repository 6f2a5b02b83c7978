' Reads and writes a binary file of routes, machines, points and analyses, each record stored as a
' fixed-size marshalled structure copied byte for byte. Read checks a text header to choose
' between two layouts. Both layouts hold count-prefixed runs of Ruta, Maquina, Punto and Analisis
' records, but the VCD layout also follows each analysis with a count of 24-bit words and ends
' with a DatosNoMedidos trailer. Write always produces the VCD layout. Errors are reported through
' the shared LastError value, so callers check it after a Nothing or False result.
Imports Dalnolix.VCR.Entities
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Collections.Generic

Public Class VcrService

    ''' <summary>
    ''' TypeError means the header matched neither identifier; ReadError and WriteError cover any
    ''' exception raised while reading or writing.
    ''' </summary>
    Public Enum TipoDeErrores
        None
        ReadError
        WriteError
        TypeError
    End Enum

    ''' <summary>
    ''' Shared by every caller. Read resets it to None on entry, but Write only assigns it on
    ''' failure.
    ''' </summary>
    Private Shared m_LastError As TipoDeErrores

    Public Shared ReadOnly Property LastError() As TipoDeErrores
        Get
            Return m_LastError
        End Get
    End Property

    Private Const VCR_STRINGID As String = "ArchivoVCR"
    Private Const VCD_STRINGID As String = "ArchivoVCD"

    Public Shared Function Read(ByVal BR As BinaryReader) As VcrFile

        m_LastError = TipoDeErrores.None
        Dim vcr As New VcrFile

        Dim value() As Char

        Try

            ' Both identifiers have the same length, so one read serves both header checks.
            value = BR.ReadChars(VCR_STRINGID.Length)

        Catch ex As Exception

            m_LastError = TipoDeErrores.ReadError

            Return Nothing

        End Try

        Try

            If New String(value) = VCR_STRINGID Then

                ' A zero or negative count makes the For loop run no iterations, so that list
                ' stays empty.
                Dim NumeroDeRutas = BR.ReadInt32
                For I = 1 To NumeroDeRutas
                    ' Each record takes exactly Marshal.SizeOf bytes. A short read at end of
                    ' stream makes ByteToObject throw, and the outer Catch turns that into
                    ' ReadError.
                    vcr.Rutas.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Ruta))), GetType(Ruta)), Ruta))
                Next

                Dim NumeroDeMaquinas = BR.ReadInt32
                For I = 1 To NumeroDeMaquinas
                    vcr.Maquinas.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Maquina))), GetType(Maquina)), Maquina))
                Next

                Dim NumeroDePuntos = BR.ReadInt32
                For I = 1 To NumeroDePuntos
                    vcr.Puntos.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Punto))), GetType(Punto)), Punto))
                Next

                Dim NumeroDeAnalisis = BR.ReadInt32
                For I = 1 To NumeroDeAnalisis
                    ' VCR analyses carry no sample words, so AnalisisData is built from the record
                    ' alone.
                    vcr.Analisis.Add(New AnalisisData(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Analisis))), GetType(Analisis)), Analisis)))
                Next

                vcr.TipoDeArchivo = VcrFile.ETipoDeArchivo.VCR

            ElseIf New String(value) = VCD_STRINGID Then

                Dim NumeroDeRutas = BR.ReadInt32
                For I = 1 To NumeroDeRutas
                    vcr.Rutas.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Ruta))), GetType(Ruta)), Ruta))
                Next

                Dim NumeroDeMaquinas = BR.ReadInt32
                For I = 1 To NumeroDeMaquinas
                    vcr.Maquinas.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Maquina))), GetType(Maquina)), Maquina))
                Next

                Dim NumeroDePuntos = BR.ReadInt32
                For I = 1 To NumeroDePuntos
                    vcr.Puntos.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Punto))), GetType(Punto)), Punto))
                Next

                Dim NumeroDeAnalisis = BR.ReadInt32
                For I = 1 To NumeroDeAnalisis
                    Dim AnalisisActual = New AnalisisData(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(Analisis))), GetType(Analisis)), Analisis))
                    ' Word count for this analysis. Zero leaves Datos unset, and a negative count
                    ' becomes ReadError through the outer Catch.
                    Dim Lineas = BR.ReadInt32
                    If Lineas <> 0 Then
                        If Lineas < 0 Then
                            Throw New InvalidDataException()
                        End If
                        Dim DatosDeAnalisis As New List(Of ClsWord24.Word24)
                        For J = 0 To Lineas - 1
                            DatosDeAnalisis.Add(CType(ByteToObject(BR.ReadBytes(Marshal.SizeOf(GetType(ClsWord24.Word24))), GetType(ClsWord24.Word24)), ClsWord24.Word24))
                        Next
                        AnalisisActual.Datos = DatosDeAnalisis.ToArray()
                    End If
                    vcr.Analisis.Add(AnalisisActual)
                Next

                ' The trailer is read only to move past it; its counters are discarded.
                BR.ReadBytes(Marshal.SizeOf(GetType(DatosNoMedidos)))

                vcr.TipoDeArchivo = VcrFile.ETipoDeArchivo.VCD

            Else

                ' The stream has already advanced past the header characters at this point.
                m_LastError = TipoDeErrores.TypeError

                Return Nothing

            End If

        Catch ex As Exception

            m_LastError = TipoDeErrores.ReadError

            Return Nothing

        End Try

        Return vcr

    End Function

    Public Shared Function Write(ByVal BW As BinaryWriter, ByVal Vf As VcrFile) As Boolean

        Dim DNM As New DatosNoMedidos
        DNM.EspectrosNoMedidos = 0
        DNM.FormasDeOndaNoMedidos = 0
        DNM.PuntosNoMedidos = 0

        ' Unmeasured points are tallied before writing begins. The analysis tallies are added
        ' inside the loop below.
        For Each pt As Punto In Vf.Puntos
            If pt.MedicionRealizada = False Then
                DNM.PuntosNoMedidos += 1
            End If
        Next

        Try

            Dim Header() As Char = VCD_STRINGID
            BW.Write(Header)

            BW.Write(Vf.Rutas.Count)
            For Each Rt As Ruta In Vf.Rutas
                BW.Write(ObjectToByte(Rt))
            Next

            BW.Write(Vf.Maquinas.Count)

            For Each Mq As Maquina In Vf.Maquinas
                BW.Write(ObjectToByte(Mq))
            Next

            BW.Write(Vf.Puntos.Count)

            For Each Pt As Punto In Vf.Puntos
                BW.Write(ObjectToByte(Pt))
            Next

            BW.Write(Vf.Analisis.Count)

            For Each analisisRow As AnalisisData In Vf.Analisis
                BW.Write(ObjectToByte(analisisRow.Anl))
                ' Words are written only for a measured analysis with non-empty data. Otherwise a
                ' zero count is written, which Read's VCD branch handles by leaving Datos unset.
                If analisisRow.Anl.MedicionRealizada AndAlso analisisRow.Datos IsNot Nothing AndAlso analisisRow.Datos.Length > 0 Then
                    BW.Write(analisisRow.Datos.Length)
                    For Each Datos24 As ClsWord24.Word24 In analisisRow.Datos
                        BW.Write(ObjectToByte(Datos24))
                    Next
                Else
                    BW.Write(0)
                    ' Only spectra and waveforms are tallied; unmeasured analyses of any other
                    ' type get the zero count but no trailer entry.
                    Select Case analisisRow.Anl.Tipo
                        Case Analisis.ETipoDeAnalisis.Espectro
                            DNM.EspectrosNoMedidos += 1
                        Case Analisis.ETipoDeAnalisis.FormaDeOnda
                            DNM.FormasDeOndaNoMedidos += 1
                    End Select
                End If
            Next

            ' The trailer goes last, matching where Read skips it.
            BW.Write(ObjectToByte(DNM))
            BW.Flush()

            ' The in-memory file now matches the layout just written, even if it was loaded as
            ' VCR.
            Vf.TipoDeArchivo = VcrFile.ETipoDeArchivo.VCD

        Catch ex As Exception

            m_LastError = TipoDeErrores.WriteError

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' With Pack:=1 the three Integers occupy 12 bytes and no padding is added.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure DatosNoMedidos
        Public EspectrosNoMedidos As Integer
        Public FormasDeOndaNoMedidos As Integer
        Public PuntosNoMedidos As Integer
    End Structure

    Private Shared Function ObjectToByte(ByVal Obj As Object) As Byte()

        ' The array is pinned so StructureToPtr can write straight into the managed buffer. False
        ' is passed because the buffer holds no earlier structure to clean up.
        Dim Datos(Marshal.SizeOf(Obj.GetType) - 1) As Byte
        Dim GH As GCHandle = GCHandle.Alloc(Datos, GCHandleType.Pinned)
        Marshal.StructureToPtr(Obj, GH.AddrOfPinnedObject, False)
        GH.Free()
        Return Datos

    End Function

    Private Shared Function ByteToObject(ByVal Datos() As Byte, ByVal Tipo As Type) As Object

        Dim P As IntPtr

        ' Any length mismatch, including a short read from ReadBytes, is reported as end of
        ' stream.
        If Datos Is Nothing OrElse Datos.Length <> Marshal.SizeOf(Tipo) Then
            Throw New EndOfStreamException()
        End If

        ' PtrToStructure needs an unmanaged pointer, so the bytes are copied into a temporary
        ' block. That block is freed once the managed object has been built.
        P = Marshal.AllocHGlobal(Marshal.SizeOf(Tipo))

        Marshal.Copy(Datos, 0, P, Datos.Length)

        Dim Obj = Marshal.PtrToStructure(P, Tipo)

        Marshal.FreeHGlobal(P)

        Return Obj

    End Function

End Class
