Imports Ivi.Driver.Interop
Imports Ivi.DCPwr.Interop
Imports Ivi.DCPwr.Interop.SetValAttributeConstants
Imports Agilent.AgilentN67xx.Interop
Imports System.IO

Module Module1

#Region " Private Shared variables "

    Private driver As AgilentN67xx 'Driver instance.

#End Region

#Region " Main ... "

    Sub Main()

        Dim agDrvr As New AgilentN67xx
        Dim j, fileSize, dataRead As Integer
        Dim i, buffSize, totalSize, numRead As Integer
        Dim fileName As String
        Dim readBuffer() As Byte
        Dim binaryData As BinaryWriter
        Dim buffer As Byte()

        Try
            Console.Write("Identifier: " + agDrvr.Identity.Identifier + vbCrLf)
            Console.Write("Revision: " + agDrvr.Identity.Revision + vbCrLf)
            Console.Write("Description: " + agDrvr.Identity.Description + vbCrLf)

            ' Initialize the driver
            Console.Write("Initializing... ")
            ' With Simulate=true the file read below is skipped.
            agDrvr.Initialize("GPIB0::20::INSTR", False, True, "Cache=true,InterchangeCheck=false,QueryInstrStatus=true,Simulate=true")
            Console.Write("Done." + vbCrLf)

            'sample code for reading files from internal memory
            'create the buffer that we want the data in
            buffSize = 1024
            dataRead = buffSize ' this initialized the counter and is updated with whatever is being read

            ' If we are in simulation mode, skip this.
            If agDrvr.DriverOperation.Simulate = False Then
                fileName = "default.dlog"
                'num is used to hold the number of file names being returned
                numRead = 0
                'get the size of the file we are reading
                fileSize = agDrvr.Files.GetSize(fileName)
                ' The upper bound is fileSize, so the array holds fileSize + 1 bytes; for 2500
                ' that is indices 0 to 2500.
                buffer = New Byte(fileSize) {}
                'Hints: (size +1) works better and so does (size + 20)

                'initialize the running total
                totalSize = 0
                'the recommended way (ReadFirst) will give you errors if the values are not correct
                dataRead = agDrvr.Files.ReadFirst(fileName, readBuffer, buffSize)
                i = 0
                For i = 0 To dataRead - 1
                    buffer(i) = readBuffer(i)
                Next

                'update the running total of actual bytes read
                totalSize = dataRead
                'read the entire file, this avoids the (length + 1) error
                Do
                    ' A chunk shorter than buffSize ends the loop; a 2500-byte file arrives as
                    ' 1024, 1024 and 452 bytes.
                    dataRead = agDrvr.Files.ReadNext(readBuffer, buffSize)
                    If dataRead > 0 Then
                        For j = 0 To dataRead - 1
                            ' i starts where the first For loop left it, at the count returned by
                            ' ReadFirst, so each chunk is appended after the previous one.
                            buffer(i) = readBuffer(j)
                            i = i + 1
                        Next j
                    End If
                    totalSize = totalSize + dataRead
                Loop While dataRead = buffSize
                'Open file and write contents to the file.
                binaryData = New BinaryWriter(File.Open(fileName, FileMode.Create))
                ' Only totalSize bytes are written, so any spare bytes at the end of buffer are
                ' left out.
                binaryData.Write(buffer, 0, totalSize)
                binaryData.Close()
            End If

            ' Read back any error(s)
            ReadInstrumentError(agDrvr)

        Catch ex As Exception
            Console.WriteLine()
            Console.WriteLine("Exception Error:")
            Console.WriteLine("  " + ex.Message)
        End Try

        ' This runs after the Try block, so the connection is closed even when an exception was
        ' caught, but only if Initialize succeeded.
        If agDrvr.Initialized Then
            Console.WriteLine()
            Console.WriteLine("Closing initialized driver...")
            agDrvr.Close()
        End If

        Console.WriteLine()
        Console.Write("Done - Press Enter to Exit ")
        Console.ReadLine()

    End Sub 'Main

#End Region

#Region " Help Functions "
    ' This function demonstrates how to read error that is reported by an instrument.
    Private Sub ReadInstrumentError(ByVal agDrvr As AgilentN67xx)

        ' Starting from 999 makes the loop run at least once; it stops when the instrument reports
        ' error 0, so the whole queue is read.
        Dim currentError As Long = 999
        Dim message As String

        Do While currentError <> 0

            agDrvr.Utility.ErrorQuery(currentError, message)

            Console.Write(vbCrLf & "ErrorQuery: " & currentError & ", " & message)

        Loop

        Console.WriteLine()

    End Sub 'ReadInstrumentError
#End Region

End Module 'Module1
