''' <summary>
''' Provides in-place Integer routines for an integer spectrum path. Window weights the samples with
''' a table of Q15 coefficients. FHT bit-reverses the array through Reverse and then runs a radix-2
''' Fast Hartley Transform. Powerspectrum pairs Hartley bins i and N-i into one-sided power values.
''' SpectCorrInternal subtracts a gain-scaled reference spectrum over a bin range. Fixed-point
''' scaling uses coefficients multiplied by 32767 and products shifted right by 15 through RSh, and
''' Reverse and FHT need a power-of-two a_N.
''' </summary>
Module MFHT
    ''' <summary>
    ''' The shift is arithmetic and keeps the sign, so RSh(-3, 1) is -2. Visual Basic masks the
    ''' count of an Integer shift to its low five bits.
    ''' </summary>
    Function RSh(ByVal a_X As Integer, ByVal a_Y As Integer) As Integer
        ' Rechtsshift um a_y Bit
        RSh = a_X >> a_Y
    End Function

    ''' <summary>
    ''' The result is the base-2 logarithm rounded down: Ld(512) and Ld(600) are both 9, and any
    ''' input of 1 or less gives 0.
    ''' </summary>
    Function Ld(ByVal a_X As Integer) As Integer
        ' Dualer Logarithmus
        Dim Tmp_L As Integer
        Tmp_L = 0
        Do While a_X > 1
            a_X = a_X \ 2
            Tmp_L = Tmp_L + 1
        Loop
        Ld = Tmp_L
    End Function

    ''' <summary>
    ''' Sample i and its mirror a_N-1-i get the same Q15 coefficient from the first half of the
    ''' window table. The table is read with step 512 \ a_N, so a_N = 256 uses entries 0, 2, … 254
    ''' and a_N = 512 uses entries 0 to 255.
    ''' </summary>
    Sub Window(ByRef a_X() As Integer, ByVal a_Window() As Integer, ByVal a_N As Integer)
        ' Wichtung durch a_Window-Funktion
        Dim Tmp_Inc As Integer, Tmp_I As Integer, Tmp_J As Integer
        Tmp_Inc = 512 \ a_N
        Tmp_J = 0
        For Tmp_I = 0 To a_N \ 2 - 1
            a_X(Tmp_I) = RSh(CInt(a_X(Tmp_I)) * CInt(a_Window(Tmp_J)), 15)
            a_X(a_N - Tmp_I - 1) = RSh(CInt(a_X(a_N - Tmp_I - 1)) * CInt(a_Window(Tmp_J)), 15)
            Tmp_J = Tmp_J + Tmp_Inc
        Next Tmp_I
    End Sub

    ''' <summary>
    ''' Tmp_J holds the bit-reversed value of Tmp_I, and the swap happens only when Tmp_I &lt;
    ''' Tmp_J, so each pair is exchanged once. For a_N = 8 the swaps are (1,4) and (3,6).
    ''' </summary>
    Sub Reverse(ByRef a_X() As Integer, ByVal a_N As Integer)
        ' Bitreverse
        Dim Tmp_J As Integer, Tmp_I As Integer, Tmp_M As Integer, Tmp_Tmp As Integer

        Tmp_J = 0
        ' The last index a_N-1 has every bit set and reverses to itself, so the loop stops one
        ' short of it.
        For Tmp_I = 0 To a_N - 2
            If Tmp_I < Tmp_J Then
                Tmp_Tmp = a_X(Tmp_J)
                a_X(Tmp_J) = a_X(Tmp_I)
                a_X(Tmp_I) = Tmp_Tmp
            End If
            ' Adds one to Tmp_J counting from its top bit: the leading ones are cleared from the
            ' top down, and then the first zero bit is set.
            Tmp_M = a_N \ 2
            Do While Tmp_M <= Tmp_J
                Tmp_J = Tmp_J - Tmp_M
                Tmp_M = Tmp_M \ 2
            Loop
            Tmp_J = Tmp_J + Tmp_M
        Next Tmp_I
    End Sub

    ''' <summary>
    ''' Runs log2(a_N) stages. Each stage merges pairs of transforms of length Kernel = k/2 into
    ''' transforms of length k, and the input must already be in bit-reversed order.
    ''' </summary>
    Sub FHT(ByRef a_X() As Integer, ByVal a_N As Integer)
        ' Fast Hartley Transform
        Dim k As Integer, KS As Integer, N_Kor As Integer, Kernel As Integer, s1 As Integer
        Dim x1 As Integer, x2 As Integer, SIN As Integer, COS As Integer

        Reverse(a_X, a_N)
        k = 2
        Kernel = 1
        Do While (k <= a_N)
            KS = Kernel \ 2
            ' Only when a_N is 512, every value is halved once, just before the k = 64 stage. This
            ' halves the output, and it gives headroom to the later stages, whose sums can double
            ' the magnitudes.
            If k = 64 And a_N = 512 Then
                For s1 = 0 To a_N - 1
                    a_X(s1) = a_X(s1) \ 2
                Next s1
            End If
            ' Handles the butterflies that need no rotation. Offset 0 has angle 0, and offset KS =
            ' Kernel/2 has angle π/2, where the rotation maps the element onto itself.
            For s1 = 0 To a_N - 1 Step k
                x1 = a_X(s1)
                a_X(s1) = CInt(x1 + a_X(s1 + Kernel))
                a_X(s1 + Kernel) = x1 - a_X(s1 + Kernel)
                ' The Integer condition is false only in the first stage, where Kernel is 1 and KS
                ' is 0.
                If (KS) Then
                    x1 = a_X(s1 + KS)
                    a_X(s1 + KS) = CInt(x1 + a_X(s1 + Kernel + KS))
                    a_X(s1 + Kernel + KS) = x1 - a_X(s1 + Kernel + KS)
                End If
            Next s1
            ' Rotates each remaining pair at Kernel+N_Kor and 2*Kernel-N_Kor by the angle
            ' π*N_Kor/Kernel, then combines them with N_Kor and Kernel-N_Kor. For Kernel = 4 only
            ' N_Kor = 1 runs, with SIN = COS = 23170.
            For N_Kor = 1 To (Kernel - 1) \ 2
                SIN = CInt(Math.Sin(Math.PI / Kernel * N_Kor) * 32767)
                COS = CInt(Math.Cos(Math.PI / Kernel * N_Kor) * 32767)
                For s1 = 0 To a_N - 1 Step k
                    x1 = a_X(s1 + Kernel + N_Kor)
                    x2 = a_X(s1 + Kernel + Kernel - N_Kor)
                    ' Adding 16384 before the 15-bit shift rounds to the nearest value instead of
                    ' toward minus infinity.
                    a_X(s1 + Kernel + N_Kor) = RSh(x1 * COS + x2 * SIN + 16384, 15)
                    a_X(s1 + Kernel + Kernel - N_Kor) = RSh(x1 * SIN - x2 * COS + 16384, 15)

                    x1 = a_X(s1 + N_Kor)
                    a_X(s1 + N_Kor) = CInt(x1 + a_X(s1 + Kernel + N_Kor))
                    a_X(s1 + Kernel + N_Kor) = x1 - a_X(s1 + Kernel + N_Kor)

                    x1 = a_X(s1 + Kernel - N_Kor)
                    a_X(s1 + Kernel - N_Kor) = CInt(x1 + a_X(s1 + Kernel + Kernel - N_Kor))
                    a_X(s1 + Kernel + Kernel - N_Kor) = x1 - a_X(s1 + Kernel + Kernel - N_Kor)
                Next s1
            Next N_Kor
            k = k * 2
            Kernel = Kernel * 2
        Loop
    End Sub

    ''' <summary>
    ''' Bin i for i = 1 to a_N/2 becomes (X(i)² + X(a_N-i)²) &gt;&gt; (10 + a_s), while entries
    ''' above a_N/2 are read but left unchanged. For example, a_s = 0, X(3) = 100 and X(a_N-3) = 200
    ''' give 50000 &gt;&gt; 10 = 48. The squares are computed in Integer, so the sums must stay
    ''' within its range.
    ''' </summary>
    Sub Powerspectrum(ByRef a_X() As Integer, ByVal a_N As Integer, ByVal a_s As Integer)
        ' Berechnung eines einseitigen Leistungsspektrums
        Dim Tmp_I As Integer, Tmp_J As Integer

        a_X(0) = CInt(RSh(CInt(a_X(0)) * CInt(a_X(0)), 10 + a_s))
        ' Bin 0 has no partner, so its single square is doubled to match the two-term sum the
        ' other bins use.
        a_X(0) = 2 * a_X(0)
        ' At Tmp_I = a_N/2 the partner index is the same bin, which is read before it is
        ' overwritten.
        For Tmp_I = 1 To CInt(a_N / 2)
            Tmp_J = a_N - Tmp_I
            a_X(Tmp_I) = CInt(RSh(CInt(CInt(a_X(Tmp_I)) * CInt(a_X(Tmp_I)) + CInt(a_X(Tmp_J)) * CInt(a_X(Tmp_J))), 10 + a_s))
        Next Tmp_I
    End Sub

    ''' <summary>
    ''' Subtracts a_Esp from a_X bin by bin over a_Sta to a_Sto, and also over the mirrored bins
    ''' when a_Cpl is set. a_Esp is shifted by 2*|a_XGain - a_EspGain| bits: left when a_X has the
    ''' larger gain, right otherwise. Within one bin of a_RealHeightIndex, when a_RealHeightAmp
    ''' exceeds twice a_minPeakReq, the shift is adjusted by 2, so only a quarter as much is
    ''' subtracted there.
    ''' </summary>
    Sub SpectCorrInternal(ByRef a_X() As Integer, ByVal a_XGain As Integer, ByVal a_Esp() As Integer, ByVal a_EspGain As Integer, ByVal a_Sta As Integer, ByVal a_Sto As Integer, ByVal a_Cpl As Boolean, ByVal a_nDftVal As Integer, ByVal a_RealHeightIndex As Integer, ByVal a_RealHeightAmp As Integer, ByVal a_minPeakReq As Integer)
        ' Sub, um Filterfunktion herauszurechnen
        '--------------------------------------------------------------------------------------
        ' a_X[]:
        ' Spektrum oder Ausgangsvektor X.
        ' Audiowave- Leistungsfehler Amplitude: (a_X[s1])
        '--------------------------------------------------------------------------------------
        ' a_Esp[]:
        ' Filterfunktionsspektrum oder Ausgangsvektor Z.
        ' Audiowave- Übertragungslinien: (a_Esp[s1])
        '--------------------------------------------------------------------------------------
        ' a_Sta/a_Sto:
        ' Variable die Start- bzw. Stopfrequenzbin enthalten.
        '----------------------------------------------------------------------------
        Dim Tmp_I As Integer, dTmp As Integer, Tmp_S As Integer
        '----------------------------------------------------------------------------
        dTmp = Math.Abs(a_XGain - a_EspGain)
        ' Each gain step counts as two bits, so a gain difference of 2 gives a shift of 4.
        dTmp <<= 1

        For Tmp_I = a_Sta To a_Sto
            ' Berechnung der Frequenzbins, die als Rauschen gemessen werden.... (Breite: realHeightIndex+/-n)
            If Math.Abs(Tmp_I - a_RealHeightIndex) <= 1 And a_RealHeightAmp > a_minPeakReq << 1 Then
                Tmp_S = 2
            Else
                Tmp_S = 0
            End If
            If a_XGain > a_EspGain Then              ' Gain abfragen
                ' Subtraktion der Frequenzbins von 0..full oder a_Sta..a_Sto -- Empty Spectrum subtrahiert --------------------------------------------------
                Tmp_S = System.Math.Min(dTmp - Tmp_S, 15)                         'Overflow vermeiden    max verschiebung ist dTmp
                ' Lowers the shift until |a_Esp| < 2^(15 - Tmp_S). Example: gains 5 and 3 give a
                ' shift of 4, and a_Esp 100 subtracts 1600. For a_Esp 3000, which is at least
                ' 2048, the shift drops to 3 and 24000 is subtracted.
                Do While (System.Math.Abs(a_Esp(Tmp_I)) >= 1 << (15 - Tmp_S) And Tmp_S > 0)
                    Tmp_S = Tmp_S - 1
                Loop
                a_X(Tmp_I) -= CInt(a_Esp(Tmp_I)) << Tmp_S
            Else
                ' With equal gains dTmp is 0, so a_Esp is subtracted unscaled, or divided by 4
                ' near the peak.
                Tmp_S = Math.Min(dTmp + Tmp_S, 15)         'Overflow vermeiden
                a_X(Tmp_I) -= CInt(a_Esp(Tmp_I)) >> Tmp_S
            End If
        Next Tmp_I
        If a_Cpl Then ' komplex, also beinhaltet es auch negative frequenzen
            ' Walks down from a_nDftVal-a_Sta to a_nDftVal-a_Sto, e.g. 502 to 412 for a_nDftVal
            ' 512, a_Sta 10, a_Sto 100. Bin 0 has no mirror, so the walk starts at bin 1 at most.
            For Tmp_I = a_nDftVal - Math.Max(a_Sta, 1) To a_nDftVal - a_Sto Step -1
                ' Berechnung der Frequenzbins, die als Rauschen gemessen werden.... (Breite: realHeightIndex+/-n)
                If Math.Abs(a_nDftVal - Tmp_I - a_RealHeightIndex) <= 1 And a_RealHeightAmp > a_minPeakReq << 1 Then
                    ' The test above measures distance through the mirrored index a_nDftVal -
                    ' Tmp_I. This reduces the same neighbourhood of a_RealHeightIndex on the
                    ' negative-frequency side.
                    Tmp_S = 2
                Else
                    Tmp_S = 0
                End If
                If a_XGain > a_EspGain Then              ' Gain abfragen
                    ' Subtraktion der Frequenzbins von 0..full oder a_Sta..a_Sto -- Empty Spectrum subtrahiert --------------------------------------------------
                    Tmp_S = System.Math.Min(dTmp - Tmp_S, 15)                         'Overflow vermeiden    max verschiebung ist dTmp
                    ' a_Esp is read at the mirrored index itself, not at its positive-frequency
                    ' partner.
                    Do While (System.Math.Abs(a_Esp(Tmp_I)) >= 1 << (15 - Tmp_S) And Tmp_S > 0)
                        Tmp_S = Tmp_S - 1
                    Loop
                    a_X(Tmp_I) -= CInt(a_Esp(Tmp_I)) << Tmp_S
                Else
                    Tmp_S = Math.Min(dTmp + Tmp_S, 15)         'Overflow vermeiden
                    a_X(Tmp_I) -= CInt(a_Esp(Tmp_I)) >> Tmp_S
                End If
            Next Tmp_I
        End If
    End Sub
End Module
