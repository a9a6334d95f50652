Imports System.IO.Ports

Module PrinterManager
    Public PrinterPort As SerialPort

    Public Sub Connect(portName As String)
        Try
            ' Crear el objeto PrinterPort si aún no está creado
            If PrinterPort Is Nothing Then
                ' Settings apply only on first creation; later calls reuse this port and ignore a
                ' different portName.
                PrinterPort = New SerialPort(portName, 9600, Parity.None, 8, StopBits.One)
                PrinterPort.DtrEnable = True
                PrinterPort.RtsEnable = True
                PrinterPort.Open()
            Else
                ' No cerrar la conexión si ya existe y está abierta
                If Not PrinterPort.IsOpen Then
                    PrinterPort.Open()
                End If
            End If
        Catch ex As Exception
            ' If Open failed, PrinterPort stays assigned but closed, so the next call retries
            ' Open.
            MsgBox("Error connecting printer: " & ex.Message)
        End Try
    End Sub

    Public Sub Disconnect()
        Try
            ' Verificar si el puerto está nulo o cerrado antes de cerrarlo
            If PrinterPort IsNot Nothing AndAlso PrinterPort.IsOpen Then
                ' Close keeps the object so Connect can reopen it; errors are swallowed silently.
                PrinterPort.Close()
            End If
        Catch ex As Exception
            ' No mostrar mensaje de error si el puerto ya está cerrado o nulo
        End Try
    End Sub

    Public Sub DisconnectSafe()
        Try
            ' Verificar si el puerto está nulo o cerrado antes de liberar
            If PrinterPort IsNot Nothing AndAlso PrinterPort.IsOpen Then
                PrinterPort.Dispose()
            End If
        Catch ex As Exception
            MsgBox("Error disconnecting printer: " & ex.Message)
        End Try
    End Sub

End Module
