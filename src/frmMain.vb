' Exchanges two planets, identified by the IDs typed into the form, inside a record file (.hst).
' It first reads the companion .xy file and decodes each planet's x and y coordinates into xy. It
' then walks the .hst bytes one record at a time. In type 16 and 20 records it swaps the two
' planets' IDs and coordinates, and it notes where the type 13 record of each planet lies. Those
' two whole records are then exchanged in place and the file is overwritten, so xy must be filled
' before the scan that reads it.
Imports System.IO

Public Class frmMain

    Private Sub butSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSwap.Click
        Dim hst As FileStream
        Dim fileSize As Integer
        Dim hstArray() As Byte
        Dim index


        Dim filename As String = txtHstFilename.Text
        ' Strips a trailing ".hst" in any case so that both extensions can be appended to one base
        ' name; "game.HST" becomes "game", and "game" is left as it is.
        If filename.Length >= 4 AndAlso filename.Substring(filename.Length - 4).ToUpper = ".HST" Then
            filename = filename.Substring(0, filename.Length - 4)
        End If

        ' Get contents of Hst file into byte array
        hst = File.OpenRead(filename & ".hst")
        fileSize = hst.Length
        ReDim hstArray(fileSize - 1)
        hst.Read(hstArray, 0, hst.Length)
        hst.Close()

        Dim oldBegin, oldLength As Integer
        Dim newBegin, newLength As Integer
        Dim moveLength
        Dim planet() As Byte
        Dim temp As Integer
        Dim planetID13, planetID16, planetID20


        Dim xy(,), xyFile
        Dim planets As Long
        Dim firstX, maxY As Integer
        Dim xyArray() As Byte  ' holds the data from the xy file
        Dim minY As Integer
        Dim maxX As Integer
        Dim i As Integer, recordType
        Dim planetData As UInt32

        Try
            ' Open .xy file, get length, read contents into array
            xyFile = New FileStream(filename & ".xy", FileMode.Open, FileAccess.Read)
            ReDim xyArray(xyFile.length - 1)
            ' The planet entries are 4 bytes each and follow an 88-byte remainder, so a 488-byte
            ' file gives (488 - 88) / 4 = 100 planets.
            planets = ((xyFile.length - 88) / 4) ' number of planets
            xyFile.Read(xyArray, 0, xyFile.length)
            xyFile.close()

            ' ReDim positions array and fill with information
            ReDim xy(planets, 2)

            For i = 0 To planets - 1
                planetData = 0  '' reset
                ' Builds a 24-bit little-endian value from the first three bytes of each 4-byte
                ' entry; the fourth byte is never read. For example, bytes 05 08 00 give &H805,
                ' which is 2053.
                planetData = planetData + xyArray(i * 4 + 84)   'array is 0 indexed so array(4) is the fifth number 
                planetData = planetData + xyArray(i * 4 + 85) * &H100 '' bitwise shifting - Hex(Asc("h") & Hex (256) = Hex(Asc("h")*256
                planetData = planetData + xyArray(i * 4 + 86) * &H10000

                If i = 0 Then   ' get the number for the first planet
                    ' The low 10 bits are an x step. The first planet starts at 1000 and each
                    ' later x adds its step to the previous x, so x never decreases: a step of 5
                    ' gives 1005, and a next step of 20 gives 1025.
                    xy(i, 0) = 1000 + (planetData And 2 ^ 10 - 1)
                    firstX = xy(i, 0)
                    maxX = xy(i, 0)
                Else    ' find the largest x
                    xy(i, 0) = xy(i - 1, 0) + (planetData And 2 ^ 10 - 1)
                    If maxX < xy(i, 0) Then
                        maxX = xy(i, 0)
                    End If
                End If

                ' Bits 10 to 21 hold y directly, in the range 0 to 4095; &H805 gives 2.
                xy(i, 1) = (planetData And &H3FFC00) / 2 ^ 10
                If minY > xy(i, 1) Then
                    minY = xy(i, 1)
                End If
                If maxY < xy(i, 1) Then    ' find the largest y
                    maxY = xy(i, 1)
                End If
            Next
        Catch ex As Exception
            ' Any failure while opening or decoding the .xy file returns before the .hst file is
            ' written.
            MsgBox("There has been an error reading the .xy file")
            Exit Sub
        End Try

        ' look for intances of the planet
        index = 0
        ' Each record begins with a 2-byte little-endian header whose low 10 bits are the payload
        ' length and whose upper 6 bits are the type. Header bytes 0A 34 give &H340A: length 10,
        ' type 13, and the next record starts 12 bytes later. The bound keeps the header read
        ' inside the array.
        While index < fileSize - 2
            moveLength = (hstArray(index) + hstArray(index + 1) * 256) Mod 1024
            recordType = Int((hstArray(index) + hstArray(index + 1) * 256) / 1024)
            Select Case recordType
                Case 13 'set production queue
                    ' The ID is the low 10 bits of the first payload word. The form's text is
                    ' compared by implicit numeric conversion. If several type 13 records match,
                    ' the last one found wins.
                    planetID13 = (hstArray(index + 2) + hstArray(index + 3) * 256) And 1023
                    If planetID13 = txtOldPlanetID.Text Then
                        oldBegin = index
                        oldLength = moveLength + 2
                    End If
                    If planetID13 = txtNewPlanetID.Text Then
                        newBegin = index
                        newLength = moveLength + 2
                    End If
                Case 16
                    ' Payload bytes 6-7 hold the ID, 8-9 hold x and 10-11 hold y, and the
                    ' replacement coordinates come from the xy row whose index is the other
                    ' planet's ID. planetID16 is read once before both tests, so a record
                    ' rewritten by the first test is not rewritten back by the second.
                    planetID16 = (hstArray(index + 2 + 6) + hstArray(index + 2 + 7) * 256) And 1023
                    If planetID16 = txtOldPlanetID.Text Then
                        hstArray(index + 2 + 6) = txtNewPlanetID.Text Mod 256
                        ' Low byte, then high byte: ID 300 is stored as 44 and 1.
                        hstArray(index + 2 + 7) = Int(txtNewPlanetID.Text / 256)
                        hstArray(index + 2 + 8) = xy(txtNewPlanetID.Text, 0) Mod 256
                        hstArray(index + 2 + 9) = Int(xy(txtNewPlanetID.Text, 0) / 256)
                        hstArray(index + 2 + 10) = xy(txtNewPlanetID.Text, 1) Mod 256
                        hstArray(index + 2 + 11) = Int(xy(txtNewPlanetID.Text, 1) / 256)
                    End If
                    If planetID16 = txtNewPlanetID.Text Then
                        hstArray(index + 2 + 6) = txtOldPlanetID.Text Mod 256
                        hstArray(index + 2 + 7) = Int(txtOldPlanetID.Text / 256)
                        hstArray(index + 2 + 8) = xy(txtOldPlanetID.Text, 0) Mod 256
                        hstArray(index + 2 + 9) = Int(xy(txtOldPlanetID.Text, 0) / 256)
                        hstArray(index + 2 + 10) = xy(txtOldPlanetID.Text, 1) Mod 256
                        hstArray(index + 2 + 11) = Int(xy(txtOldPlanetID.Text, 1) / 256)
                    End If
                Case 20
                    ' In this record type the ID sits at payload bytes 4-5, after x at bytes 0-1
                    ' and y at bytes 2-3.
                    planetID20 = (hstArray(index + 2 + 4) + hstArray(index + 2 + 5) * 256) And 1023
                    If planetID20 = txtOldPlanetID.Text Then
                        hstArray(index + 2 + 4) = txtNewPlanetID.Text Mod 256
                        hstArray(index + 2 + 5) = Int(txtNewPlanetID.Text / 256)
                        hstArray(index + 2) = xy(txtNewPlanetID.Text, 0) Mod 256
                        hstArray(index + 2 + 1) = Int(xy(txtNewPlanetID.Text, 0) / 256)
                        hstArray(index + 2 + 2) = xy(txtNewPlanetID.Text, 1) Mod 256
                        hstArray(index + 2 + 3) = Int(xy(txtNewPlanetID.Text, 1) / 256)
                    End If
                    If planetID20 = txtNewPlanetID.Text Then
                        hstArray(index + 2 + 4) = txtOldPlanetID.Text Mod 256
                        hstArray(index + 2 + 5) = Int(txtOldPlanetID.Text / 256)
                        hstArray(index + 2) = xy(txtOldPlanetID.Text, 0) Mod 256
                        hstArray(index + 2 + 1) = Int(xy(txtOldPlanetID.Text, 0) / 256)
                        hstArray(index + 2 + 2) = xy(txtOldPlanetID.Text, 1) Mod 256
                        hstArray(index + 2 + 3) = Int(xy(txtOldPlanetID.Text, 1) / 256)
                    End If
            End Select
            ' Skips the 2-byte header plus the payload.
            index = index + 2 + moveLength
        End While

        ' This puts the earlier record first. The lengths are of whole records, header included.
        If oldBegin > newBegin Then
            temp = oldBegin
            oldBegin = newBegin
            newBegin = temp

            temp = oldLength
            oldLength = newLength
            newLength = temp
        End If

        ' Both offsets stay 0 unless matching type 13 records were found; otherwise only the type
        ' 16 and 20 edits are saved.
        If oldBegin > 0 And newBegin > 0 Then
            ' copy the section between the elements
            Dim beforePlanets(oldBegin - 1) As Byte
            ReDim planet(oldLength - 1)
            ' The file is cut into five pieces: before, first record, between, second record and
            ' after. With records at 10 (length 6) and 30 (length 8) in a 50-byte file, the pieces
            ' are 10, 6, 14, 8 and 12 bytes long.
            Dim betweenPlanets(newBegin - oldBegin - oldLength - 1) As Byte
            Dim newPlanet(newLength - 1) As Byte
            Dim afterPlanets(fileSize - newBegin - newLength - 1) As Byte
            Array.ConstrainedCopy(hstArray, 0, beforePlanets, 0, oldBegin)
            Array.ConstrainedCopy(hstArray, oldBegin, planet, 0, oldLength)
            Array.ConstrainedCopy(hstArray, oldBegin + oldLength, betweenPlanets, 0, newBegin - oldBegin - oldLength)
            Array.ConstrainedCopy(hstArray, newBegin, newPlanet, 0, newLength)
            Array.ConstrainedCopy(hstArray, newBegin + newLength, afterPlanets, 0, fileSize - newBegin - newLength)

            ' change the ID in the planet byte array to newPlanet's, and newPlanet's to planet's
            Dim idWord As Integer
            Dim planetID As Integer = (planet(2) + planet(3) * 256) And 1023
            ' Each record keeps its own top two bits (&HC000) and takes the other record's 10-bit
            ' ID; bits 10 to 13 become zero. A word of &H8005 receiving ID 7 becomes &H8007.
            idWord = ((planet(2) + planet(3) * 256) And &HC000) + ((newPlanet(2) + newPlanet(3) * 256) And 1023)
            planet(2) = idWord Mod &H100
            planet(3) = Int(idWord / &H100)

            ' change the ID in the newPlanet byte array
            idWord = ((newPlanet(2) + newPlanet(3) * 256) And &HC000) + planetID
            newPlanet(2) = idWord Mod &H100
            newPlanet(3) = Int(idWord / &H100)

            ' Rebuilds the array with the two records exchanged. The total length is unchanged, so
            ' in the example the second record now starts at 10 and the first at 32.
            Array.ConstrainedCopy(beforePlanets, 0, hstArray, 0, beforePlanets.Length)
            Array.ConstrainedCopy(newPlanet, 0, hstArray, beforePlanets.Length, newPlanet.Length)
            Array.ConstrainedCopy(betweenPlanets, 0, hstArray, beforePlanets.Length + newPlanet.Length, betweenPlanets.Length)
            Array.ConstrainedCopy(planet, 0, hstArray, beforePlanets.Length + newPlanet.Length + betweenPlanets.Length, planet.Length)
            Array.ConstrainedCopy(afterPlanets, 0, hstArray, beforePlanets.Length + newPlanet.Length + betweenPlanets.Length + planet.Length, afterPlanets.Length)
        End If

        ' Save changes
        hst = File.Create(filename & ".hst")
        hst.Write(hstArray, 0, hstArray.Length)
        hst.Close()
        MsgBox("Complete")
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
