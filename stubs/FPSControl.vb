' Stand-in for the FPSControl frame-timing library, which no registry serves. FPSCtrl and
' ProcCounter keep a frame to 1/pFPS s with a Stopwatch and measure the rate really reached.
Imports System.Diagnostics
Imports System.Threading

Namespace FPSControl

    Public Class FPSCtrl
        Inherits FPSControl.ProcCounter

        ''' <summary>
        ''' pFPS frames a second; FPS is measured over pSample frames.
        ''' </summary>
        Public Sub New(ByVal pFPS As Integer, ByVal pSample As Integer)
            MyBase.New(pFPS, pSample)
        End Sub

        ''' <summary>
        ''' Starts a frame: its time, and its count towards FPS.
        ''' </summary>
        Public Sub Update()
            UpdateTime()
            Count()
        End Sub

    End Class

    Namespace FPSControl

        Public Class ProcCounter

            Private ReadOnly fFrameTicks As Long
            Private ReadOnly fSample As Integer
            Private ReadOnly oWatch As Stopwatch = Stopwatch.StartNew()
            Private fFrameStart As Long
            Private fSampleStart As Long
            Private fCount As Integer
            Private fFPS As Double

            Public Sub New(ByVal pFPS As Integer, Optional ByVal pSample As Integer = 60)
                fFrameTicks = Stopwatch.Frequency \ pFPS
                fSample = pSample
            End Sub

            ''' <summary>
            ''' Marks the start of a frame.
            ''' </summary>
            Public Sub UpdateTime()
                fFrameStart = oWatch.ElapsedTicks
            End Sub

            ''' <summary>
            ''' Counts a frame; every pSample frames FPS becomes the rate over them.
            ''' </summary>
            Public Sub Count()
                fCount += 1
                If fCount >= fSample Then
                    fFPS = fCount * Stopwatch.Frequency / Math.Max(1, oWatch.ElapsedTicks - fSampleStart)
                    fSampleStart = oWatch.ElapsedTicks
                    fCount = 0
                End If
            End Sub

            ''' <summary>
            ''' Sleeps out the rest of the frame.
            ''' </summary>
            Public Sub Wait()
                Dim vRest As Long = fFrameStart + fFrameTicks - oWatch.ElapsedTicks
                If vRest > 0 Then Thread.Sleep(CInt(vRest * 1000 \ Stopwatch.Frequency))
            End Sub

            Public ReadOnly Property FPS As Double
                Get
                    Return fFPS
                End Get
            End Property

        End Class

    End Namespace

End Namespace
