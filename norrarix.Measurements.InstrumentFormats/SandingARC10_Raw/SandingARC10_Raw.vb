Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports norrarix.Measurements.Plugin
Imports norrarix.Measurements.SimTrans


' Converter plugin for ARC 10 Theodolite
' Input Format is *.txt file
' Format: 
'   First Record: TID,instrumentname,version,Serialnumber
'   CO INSTRUMENT TYPE NAME,2,(char. value) <--name of the instrument type, can be set in for example instrument manager
'   CO UNITS,3,(char. value) <-- F = feet, M = meters, Y = yards, I = international feet
'   CO ANGLES,4,(char. value) GON = gons, DEG = degrees, MIL = mils RAD = radian
'   CO PPM,5,(float value)  atmospheric parameters in Parts Per Million. Scale factor used to correct for effect of atmospheric conditions on EDM measurements, calculated using the Barometric Pressure, Temperature and Humidity in PTH,40 record.
'   EDM ,6,(char. value) EDM type eg. carrier wave, microwave, infra red, radio wave, pulsed solid state
'   EM: Electro-magnetic Measurement
'   TH Target Height
'   HA Horizontal Angle
'   VA Vertical Angle
'   SD Slope Distance
'   MP Store Measured Radial Point
'   EM,(float value) electro-magnetic measurement constant x.xxxxy <-- in ...METRIC format only for electronic (non-optical theodolites)
'   SS: Start Station Setup for Measurements
'   ST Station
'   CC Store Point Name Or Description of Previously Coded Point
'   UP Computed Point
'   HS: Horizontal Offset
''' <summary>
''' Plugin that reads a text export line by line into known points and setups, each setup
''' holding its measurements.
''' </summary>
Public Class SandingARC10_Raw
    Implements ITotalStationPlugin

    Dim objHost As norrarix.Measurements.Plugin.IHost
    Dim mName As String
    Dim msn As String
    Dim mAngles As AngleType
    Dim mLengths As LenghtType = LenghtType.Meters
    Private Enum AngleType
        Grads
        Degrees
        Rads
        Mils
    End Enum
    Private Enum LenghtType
        Feet
        USFeet
        Yards
        Meters
    End Enum
    Public Event ErrorOccuredInFile(msg As String) Implements ITotalStationPlugin.ErrorOccuredInFile
    Public Event Message(msg As String) Implements ITotalStationPlugin.Message

    ReadOnly Property Author As String Implements ITotalStationPlugin.Author
        Get
            Return "Contoso Geomatics"
        End Get
    End Property

    ReadOnly Property FormatName As String Implements ITotalStationPlugin.FormatName
        Get
            Return "Raw Format"
        End Get
    End Property

    ReadOnly Property TotalStationName As String Implements ITotalStationPlugin.TotalStationName
        Get
            Return "SANDING ARC10"
        End Get
    End Property

    ReadOnly Property Version As String Implements ITotalStationPlugin.Version
        Get
            Return "1.2"
        End Get
    End Property

    ReadOnly Property FileExtensions As List(Of String) Implements ITotalStationPlugin.FileExtensions
        Get
            Dim ext As New List(Of String)
            ext.Add("ARC∙10 Files (*.txt)|*.txt")
            ext.Add("All Files (*.*)|*.*")
            Return (ext)
        End Get
    End Property

    ReadOnly Property InstrumentName As String
        Get
            Return mName + " S/N:" + msn
        End Get
    End Property

    Sub Initialize(Host As IHost) Implements ITotalStationPlugin.Initialize
        objHost = Host

    End Sub

    Private Sub ReadCO(co As String)
        Dim col As String() = co.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        ' Records with fewer than two words are ignored.
        If col.Count < 2 Then Exit Sub

        ' CO INSTRUMENT TYPE NAME,2,(char. value) 
        '	<--name of the instrument type, can be set in for example instrument manager
        ' CO UNITS,3,(char. value) <-- F = feet, M = meters, Y = yards, I = international feet
        ' CO ANGLES,4,(char. value) GON = gons, DEG = degrees, MIL = mils RAD = radian
        ' CO PPM,5,(float value) 
        '	atmospheric parameters in Parts Per Million. Scale factor used to correct for effect of
        '	atmospheric conditions on EDM measurements, calculated using the Barometric Pressure,
        '	Temperature and Humidity in PTH,40 record.
        ' CO EDM ,6,(char. value) 
        '	EDM type eg. carrier wave, microwave, infra red, radio wave, pulsed solid state
        ' CO EM,(float value) 
        '	electro-magnetic measurement constant x.xxxxy <-- in ...METRIC format only for electronic
        '	(non-optical theodolites)
        Select Case col(0)
            Case "INST"
                mName = col(1).Trim
                Exit Sub
            Case "UNITS"
                ' An unrecognised unit letter keeps the previous setting, which starts as Meters.
                Select Case col(1).Trim
                    Case "M"
                        mLengths = LenghtType.Meters
                    Case "F"
                        mLengths = LenghtType.Feet
                    Case "Y"
                        mLengths = LenghtType.Yards
                End Select
                ' A UNITS record needs three words, or this throws and stops the import. GON,
                ' DEG, MIL and RAD set the angle unit; other values keep the previous setting.
                Select Case col(2).Trim
                    Case "GON"
                        mAngles = AngleType.Grads
                    Case "DEG"
                        mAngles = AngleType.Degrees
                    Case "MIL"
                        mAngles = AngleType.Mils
                    Case "RAD"
                        mAngles = AngleType.Rads
                    Case Else
                End Select
        End Select

    End Sub

    Function Convert(FullPathFileName As String) As ISimFJ Implements ITotalStationPlugin.Convert
        Dim asim As New SimFJ
        Dim sim As ISimSetup
        Dim linenr As Integer
        Dim measurement As ISimMeasurement
        ' A missing file gives an empty result with no error event.
        If My.Computer.FileSystem.FileExists(FullPathFileName) = False Then
            Return asim
        End If
        Dim r As New System.IO.StreamReader(FullPathFileName)
        Dim stemp As String
        stemp = r.ReadToEnd
        r.Close()
        ' Records are split on CR only, after each lone LF is made a CR LF pair; the LF of each
        ' pair is removed per line below.
        Dim list As String() = stemp.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf).Split(ChrW(13))

        Dim point As ISimPoint
        Dim s As String()
        Dim counter As Integer = 0
        Try
            For i As Integer = 0 To list.Count - 1
                If list(i).Trim = "" Then Continue For
                ' One-based index into the split array, so skipped blank lines still count
                ' toward the reported number.
                linenr = i + 1
                Dim alist As String = list(i).Replace(ChrW(10), "")
                ' The record code sits in the first three characters, and the fields start
                ' after a one-character separator at index 3. A line shorter than four
                ' characters throws and ends the import at that line.
                Dim cmd As String = alist.Substring(0, 3).Trim
                Dim srec As String = alist.Substring(4)
                s = srec.Split(",")
                Select Case cmd
                    Case "CO"
                        ' Only field 1 is passed on, and it is split on spaces, so "UNITS M
                        ' GON" gives the words UNITS, M and GON.
                        ReadCO(s(1).Trim)

                    Case "UP", "MP", "CC", "RE"
                        point = New SimPoint
                        point.Code = Trim(s(0))
                        point.X = Trim(s(2))
                        point.Y = Trim(s(3))
                        ' A blank height field is stored as zero.
                        If s(4).Trim = "" Then
                            point.Z = 0.0#
                        Else
                            point.Z = Trim(s(4))
                        End If
                        point.Description = Trim((s(1)))
                        asim.KnownPoints.Add(point)
                        point = Nothing
                    Case "ST"
                        ' An ST record closes the previous setup before opening the next.
                        ' Setups are numbered from 1, giving "Setup:1", "Setup:2" and so on.
                        If sim Is Nothing = False Then
                            asim.Setups.Add(sim)
                            sim = Nothing
                            sim = New SimSetup
                            counter += 1
                            RaiseEvent Message("New Setup")
                        Else
                            sim = New SimSetup
                            counter += 1
                            RaiseEvent Message("New Setup")
                        End If
                        sim.Name = "Setup:" + counter.ToString
                        sim.StationCode = Trim((s(0)))
                        sim.InstrumentHeight_InMeters = getLength(Trim(s(2)))
                    Case "BKB"
                        measurement = New SimMeasurement
                        measurement.Code = Trim((s(0)))
                        measurement.Description = Trim(s(1))
                        measurement.TH_InMeters = getLength(Trim(s(2)))
                        measurement.HA_InRad = getRad(Trim(s(3)))
                        ' A BKB or SS record before any ST has no setup to join, so it throws
                        ' and stops the import.
                        sim.Measurements.Add(measurement)
                        measurement = Nothing
                    Case "SS"
                        measurement = New SimMeasurement
                        measurement.Code = Trim(s(0))
                        measurement.TH_InMeters = getLength(Trim(s(2)))
                        If s(7).Trim <> "" Then
                            measurement.SD_InMeters = getLength(Trim(s(7)))
                        Else
                            ' When field 7 is blank, -999 is stored in place of a distance.
                            measurement.SD_InMeters = -999.0#
                        End If
                        measurement.HA_InRad = getRad(Trim(s(3)))
                        measurement.VA_InRad = getRad(Trim(s(4)))
                        measurement.Description = Trim(s(1))
                        sim.Measurements.Add(measurement)
                        measurement = Nothing

                End Select
            Next
        Catch ex As Exception
            RaiseEvent ErrorOccuredInFile("Error occured in Line: " + linenr.ToString)
            If sim Is Nothing = False Then
                asim.Setups.Add(sim)
                sim = Nothing
            End If
            Return asim
        End Try

        ' The last setup is added only here, because an ST record adds only the setup before
        ' it.
        If sim Is Nothing = False Then
            asim.Setups.Add(sim)
            sim = Nothing
        End If
        Return asim
    End Function

    ''' <summary>
    ''' Converts to meters using the unit set by the CO UNITS record. For example, 100 ft gives
    ''' 30.48 m and 10 yd gives 9.144 m.
    ''' </summary>
    Private Function getLength(str As String) As Double
        Select Case mLengths
            Case LenghtType.Meters
                Return CDbl(str)
            Case LenghtType.Feet
                Return CDbl(str) * 0.3048
            Case LenghtType.Yards
                Return CDbl(str) * 0.9144
            Case LenghtType.USFeet
                Return CDbl(str) * 0.3048006096
        End Select
    End Function

    Private Function getRad(str As String) As Double
        ' Converts from the unit set by the CO UNITS record, gons at first, where 200 gon is
        ' pi radians. For example, 100 becomes pi/2, about 1.5708.
        Select Case mAngles
            Case AngleType.Degrees
                Return CDbl(str) * Math.PI / 180.0#
            Case AngleType.Mils
                Return CDbl(str) * Math.PI / 3200.0#
            Case AngleType.Rads
                Return CDbl(str)
        End Select
        Return CDbl(str) * Math.PI / 200.0#
    End Function

End Class
