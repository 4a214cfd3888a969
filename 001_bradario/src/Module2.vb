''' <summary>
''' Decrypts a data file and renders the stock chart. The decryption path runs aa16 → aa56 → aa47:
''' aa56 builds the 16 DES round keys into aa21 and decrypts the buffer in CBC mode. It then strips
''' a 12-byte header and leaves the plaintext in aab_c, which ab04 can pass through the RC4-style
''' stream cipher in ab11, keyed by ab26. The bit and byte helpers aa31, aa32, ac05, aea04 and aea09
''' exchange results through the shared arrays ac06 and ac04-style bit buffers. The chart code loads
''' daily bars into a day-indexed calendar and compacts them into newest-first display arrays,
''' optionally adjusting for splits and dividends. It then draws the cursor, the bars and the info
''' box from the shared view state draw_beg, find_k and picture_step.
''' </summary>
Module Module2

    ''' <summary>
    ''' Raised with a percentage while aa56 decrypts. It is raised at most about once per percent,
    ''' and always with 100 at the end.
    ''' </summary>
    Public Event aa20(ByRef ac02 As Integer)
    ''' <summary>
    ''' The four bytes of the last value split by ac05, least significant first; aa47 and aea04 read
    ''' them right after each call.
    ''' </summary>
    Public ac06(3) As Byte
    Public ac07(3) As Integer
    ''' <summary>
    ''' RC4 permutation produced by ab26 for the key in ab02; ab11 copies it, so it stays the
    ''' key-schedule result between calls.
    ''' </summary>
    Public ab01(255) As Short
    ''' <summary>
    ''' The key ab01 was last built for; ab26 returns early when given the same key again.
    ''' </summary>
    Public ab02 As String
    ''' <summary>
    ''' Holds the result of the last aa16 or ab11 call.
    ''' </summary>
    Public aab_c() As Byte
    ''' <summary>
    ''' Upper bound of aab_c; ab04 sizes its buffer with it.
    ''' </summary>
    Public aab_c_iii As Short
    Public aa13s() As aa17
    Public aa18 As Integer
    ''' <summary>
    ''' DES round keys: 48 bits for each round 1 to 16 (column 0 is unused), written by aa56 and
    ''' read by aa47.
    ''' </summary>
    Public aa21(47, 16) As Byte
    Public aa22(63) As Byte
    Public aa23(31) As Byte
    Public aa24(63) As Byte
    Public aa25(55) As Byte
    Public aa26(47) As Byte
    Public aa27(63) As Byte
    Public aa28(63) As Byte
    Public aa29(16) As Byte
    Public aa19 As String
    ''' <summary>
    ''' S-box lookup: first index is the box 0 to 7, the other six are the six input bits. Each
    ''' entry is an Int32 whose four bytes, split by ac05, are the box's four output bits.
    ''' </summary>
    Public aa30(7, 1, 1, 1, 1, 1, 1) As Int32

    Public Structure aa17
        Public Object_Renamed As Object
    End Structure

    ''' <summary>
    ''' Expands ac03 bytes of aa58 into ac03*8 one-bit bytes in ac04, most significant bit first.
    ''' For example, byte &amp;HA0 gives 1,0,1,0,0,0,0,0.
    ''' </summary>
    Sub aa31(ByRef aa58() As Byte, ByRef ac03 As Integer, ByRef ac04() As Byte)
        Static bitIndex As Short
        Static bitPos As Integer
        Static byteIndex As Integer
        Static byteValue As Byte
        ' Each bit slot starts from aa28's value and only 1 bits are then written, so a 0 input
        ' bit leaves aa28's value in place; ac04 must hold at least ac03*8 entries.
        For bitIndex = 0 To (ac03 * 8) - 1
            ac04(bitIndex) = aa28(bitIndex)
        Next bitIndex

        bitPos = 0
        For byteIndex = 0 To ac03 - 1
            byteValue = aa58(byteIndex)

            If (byteValue And &H80) Then
                ac04(bitPos) = 1
            End If

            If (byteValue And &H40) Then
                ac04(bitPos + 1) = 1
            End If

            If (byteValue And &H20) Then
                ac04(bitPos + 2) = 1
            End If

            If (byteValue And &H10) Then
                ac04(bitPos + 3) = 1
            End If

            If (byteValue And &H8) Then
                ac04(bitPos + 4) = 1
            End If

            If (byteValue And &H4) Then
                ac04(bitPos + 5) = 1
            End If

            If (byteValue And &H2) Then
                ac04(bitPos + 6) = 1
            End If

            If (byteValue And &H1) Then
                ac04(bitPos + 7) = 1
            End If

            bitPos = bitPos + 8
        Next byteIndex
    End Sub

    ''' <summary>
    ''' Inverse of aa31: packs ac03*8 entries of ac04 into ac03 bytes, first entry as the high bit.
    ''' Only an entry equal to exactly 1 counts as a set bit.
    ''' </summary>
    Sub aa32(ByRef ac04() As Byte, ByRef ac03 As Integer, ByRef aa58() As Byte)
        Static bitPos As Integer
        Static byteIndex As Integer
        Static byteValue As Byte

        bitPos = 0
        For byteIndex = 0 To ac03 - 1
            byteValue = 0

            If ac04(bitPos) = 1 Then
                byteValue = byteValue + &H80
            End If

            If ac04(bitPos + 1) = 1 Then
                byteValue = byteValue + &H40
            End If

            If ac04(bitPos + 2) = 1 Then
                byteValue = byteValue + &H20
            End If

            If ac04(bitPos + 3) = 1 Then
                byteValue = byteValue + &H10
            End If

            If ac04(bitPos + 4) = 1 Then
                byteValue = byteValue + &H8
            End If

            If ac04(bitPos + 5) = 1 Then
                byteValue = byteValue + &H4
            End If

            If ac04(bitPos + 6) = 1 Then
                byteValue = byteValue + &H2
            End If

            If ac04(bitPos + 7) = 1 Then
                byteValue = byteValue + &H1
            End If

            aa58(byteIndex) = byteValue
            bitPos = bitPos + 8
        Next byteIndex
    End Sub

    ''' <summary>
    ''' Decrypts one 8-byte block in place with the round keys in aa21. The rounds run from 16 down
    ''' to 1, which is the DES decryption order, so aa56 must fill aa21 first.
    ''' </summary>
    Sub aa47(ByRef aa45() As Byte)
        Static leftHalf(31) As Byte
        Static rightHalf(31) As Byte
        Static joined(63) As Byte
        Static sboxOut(31) As Byte
        Static newRight(31) As Byte
        Static expanded(47) As Byte
        Static bits(63) As Byte
        Static bitIndex As Integer
        Static roundIndex As Integer
        Static byteIndex As Integer

        ' bits is a Static buffer reused across calls; aa31 refreshes all 64 entries for the 8
        ' bytes.
        aa31(aa45, 8, bits)

        ' aa24 maps the 64 input bits into the two 32-bit halves.
        For bitIndex = 0 To 31
            leftHalf(bitIndex) = bits(aa24(bitIndex))
            rightHalf(bitIndex) = bits(aa24(bitIndex + 32))
        Next bitIndex

        ' Feistel round: the new right half is the old left XOR f(right), and the old right
        ' becomes the new left.
        For roundIndex = 16 To 1 Step -1
            ' Expands the 32-bit right half to 48 bits, each group of six overlapping its
            ' neighbours by one bit at both ends (bit 31 wraps to the front, bit 0 to the end),
            ' XORed with the round key.
            expanded(0) = rightHalf(31) Xor aa21(0, roundIndex)
            expanded(1) = rightHalf(0) Xor aa21(1, roundIndex)
            expanded(2) = rightHalf(1) Xor aa21(2, roundIndex)
            expanded(3) = rightHalf(2) Xor aa21(3, roundIndex)
            expanded(4) = rightHalf(3) Xor aa21(4, roundIndex)
            expanded(5) = rightHalf(4) Xor aa21(5, roundIndex)
            expanded(6) = rightHalf(3) Xor aa21(6, roundIndex)
            expanded(7) = rightHalf(4) Xor aa21(7, roundIndex)
            expanded(8) = rightHalf(5) Xor aa21(8, roundIndex)
            expanded(9) = rightHalf(6) Xor aa21(9, roundIndex)
            expanded(10) = rightHalf(7) Xor aa21(10, roundIndex)
            expanded(11) = rightHalf(8) Xor aa21(11, roundIndex)
            expanded(12) = rightHalf(7) Xor aa21(12, roundIndex)
            expanded(13) = rightHalf(8) Xor aa21(13, roundIndex)
            expanded(14) = rightHalf(9) Xor aa21(14, roundIndex)
            expanded(15) = rightHalf(10) Xor aa21(15, roundIndex)
            expanded(16) = rightHalf(11) Xor aa21(16, roundIndex)
            expanded(17) = rightHalf(12) Xor aa21(17, roundIndex)
            expanded(18) = rightHalf(11) Xor aa21(18, roundIndex)
            expanded(19) = rightHalf(12) Xor aa21(19, roundIndex)
            expanded(20) = rightHalf(13) Xor aa21(20, roundIndex)
            expanded(21) = rightHalf(14) Xor aa21(21, roundIndex)
            expanded(22) = rightHalf(15) Xor aa21(22, roundIndex)
            expanded(23) = rightHalf(16) Xor aa21(23, roundIndex)
            expanded(24) = rightHalf(15) Xor aa21(24, roundIndex)
            expanded(25) = rightHalf(16) Xor aa21(25, roundIndex)
            expanded(26) = rightHalf(17) Xor aa21(26, roundIndex)
            expanded(27) = rightHalf(18) Xor aa21(27, roundIndex)
            expanded(28) = rightHalf(19) Xor aa21(28, roundIndex)
            expanded(29) = rightHalf(20) Xor aa21(29, roundIndex)
            expanded(30) = rightHalf(19) Xor aa21(30, roundIndex)
            expanded(31) = rightHalf(20) Xor aa21(31, roundIndex)
            expanded(32) = rightHalf(21) Xor aa21(32, roundIndex)
            expanded(33) = rightHalf(22) Xor aa21(33, roundIndex)
            expanded(34) = rightHalf(23) Xor aa21(34, roundIndex)
            expanded(35) = rightHalf(24) Xor aa21(35, roundIndex)
            expanded(36) = rightHalf(23) Xor aa21(36, roundIndex)
            expanded(37) = rightHalf(24) Xor aa21(37, roundIndex)
            expanded(38) = rightHalf(25) Xor aa21(38, roundIndex)
            expanded(39) = rightHalf(26) Xor aa21(39, roundIndex)
            expanded(40) = rightHalf(27) Xor aa21(40, roundIndex)
            expanded(41) = rightHalf(28) Xor aa21(41, roundIndex)
            expanded(42) = rightHalf(27) Xor aa21(42, roundIndex)
            expanded(43) = rightHalf(28) Xor aa21(43, roundIndex)
            expanded(44) = rightHalf(29) Xor aa21(44, roundIndex)
            expanded(45) = rightHalf(30) Xor aa21(45, roundIndex)
            expanded(46) = rightHalf(31) Xor aa21(46, roundIndex)
            expanded(47) = rightHalf(0) Xor aa21(47, roundIndex)

            ' Each six-bit group selects an aa30 entry; ac05 splits it into ac06, whose four bytes
            ' become four output bits in sboxOut.
            ac05(aa30(0, expanded(0), expanded(1), expanded(2), expanded(3), expanded(4), expanded(5)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(1, expanded(6), expanded(7), expanded(8), expanded(9), expanded(10), expanded(11)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 4) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(2, expanded(12), expanded(13), expanded(14), expanded(15), expanded(16), expanded(17)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 8) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(3, expanded(18), expanded(19), expanded(20), expanded(21), expanded(22), expanded(23)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 12) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(4, expanded(24), expanded(25), expanded(26), expanded(27), expanded(28), expanded(29)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 16) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(5, expanded(30), expanded(31), expanded(32), expanded(33), expanded(34), expanded(35)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 20) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(6, expanded(36), expanded(37), expanded(38), expanded(39), expanded(40), expanded(41)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 24) = ac06(byteIndex)
            Next byteIndex
            ac05(aa30(7, expanded(42), expanded(43), expanded(44), expanded(45), expanded(46), expanded(47)))
            For byteIndex = 0 To 3
                sboxOut(byteIndex + 28) = ac06(byteIndex)
            Next byteIndex

            ' Permutes the 32 S-box output bits with a fixed order and XORs them into the left
            ' half.
            newRight(0) = leftHalf(0) Xor sboxOut(15)
            newRight(1) = leftHalf(1) Xor sboxOut(6)
            newRight(2) = leftHalf(2) Xor sboxOut(19)
            newRight(3) = leftHalf(3) Xor sboxOut(20)
            newRight(4) = leftHalf(4) Xor sboxOut(28)
            newRight(5) = leftHalf(5) Xor sboxOut(11)
            newRight(6) = leftHalf(6) Xor sboxOut(27)
            newRight(7) = leftHalf(7) Xor sboxOut(16)
            newRight(8) = leftHalf(8) Xor sboxOut(0)
            newRight(9) = leftHalf(9) Xor sboxOut(14)
            newRight(10) = leftHalf(10) Xor sboxOut(22)
            newRight(11) = leftHalf(11) Xor sboxOut(25)
            newRight(12) = leftHalf(12) Xor sboxOut(4)
            newRight(13) = leftHalf(13) Xor sboxOut(17)
            newRight(14) = leftHalf(14) Xor sboxOut(30)
            newRight(15) = leftHalf(15) Xor sboxOut(9)
            newRight(16) = leftHalf(16) Xor sboxOut(1)
            newRight(17) = leftHalf(17) Xor sboxOut(7)
            newRight(18) = leftHalf(18) Xor sboxOut(23)
            newRight(19) = leftHalf(19) Xor sboxOut(13)
            newRight(20) = leftHalf(20) Xor sboxOut(31)
            newRight(21) = leftHalf(21) Xor sboxOut(26)
            newRight(22) = leftHalf(22) Xor sboxOut(2)
            newRight(23) = leftHalf(23) Xor sboxOut(8)
            newRight(24) = leftHalf(24) Xor sboxOut(18)
            newRight(25) = leftHalf(25) Xor sboxOut(12)
            newRight(26) = leftHalf(26) Xor sboxOut(29)
            newRight(27) = leftHalf(27) Xor sboxOut(5)
            newRight(28) = leftHalf(28) Xor sboxOut(21)
            newRight(29) = leftHalf(29) Xor sboxOut(10)
            newRight(30) = leftHalf(30) Xor sboxOut(3)
            newRight(31) = leftHalf(31) Xor sboxOut(24)

            ' Left must be overwritten before right, since newRight already captured the old left.
            For byteIndex = 0 To 31
                leftHalf(byteIndex) = rightHalf(byteIndex)
            Next byteIndex

            For byteIndex = 0 To 31
                rightHalf(byteIndex) = newRight(byteIndex)
            Next byteIndex
        Next roundIndex

        ' After the last round the halves are joined right-first, undoing the final swap, then
        ' permuted by aa27 and packed back into the caller's block.
        For byteIndex = 0 To 31
            joined(byteIndex) = rightHalf(byteIndex)
        Next byteIndex
        For byteIndex = 0 To 31
            joined(byteIndex + 32) = leftHalf(byteIndex)
        Next byteIndex
        For bitIndex = 0 To 63
            bits(bitIndex) = joined(aa27(bitIndex))
        Next bitIndex
        aa32(bits, 8, aa45)
    End Sub

    ''' <summary>
    ''' Decrypts aa58 in place with the key aa61 (DES-CBC, zero IV) and then trims it to the
    ''' payload. The payload is the 32-bit length at bytes 8 to 11 followed by data from byte 12
    ''' onward.
    ''' </summary>
    Sub aa56(ByRef aa58() As Byte, Optional ByRef aa61 As String = "")
        Dim i As Integer
        Dim offset As Integer
        Dim dataLength As Integer
        Dim totalLength As Integer
        Dim percent As Integer
        Dim nextReport As Integer
        Dim block(7) As Byte
        Dim previous(7) As Byte
        Dim permutedKey(63) As Byte
        Dim keyBits(63) As Byte
        Dim rotateTemp(1) As Byte
        Dim subKey(55) As Byte
        Dim leftKey(27) As Byte
        Dim rightKey(27) As Byte
        Dim copyBuffer() As Byte
        Dim k As Integer
        Dim j As Short
        Dim keyLength As Short
        Dim keyBytes() As Byte
        Dim upper As Short
        Dim keyText As String
        Dim bitCount As Integer

        ' Each key character becomes one byte through Asc.
        keyText = aa61
        keyLength = Len(keyText)
        ReDim keyBytes(keyLength - 1)
        For k = 1 To keyLength
            keyBytes(k - 1) = Asc(Mid(keyText, k, 1))
        Next k
        ' Only the first 8 key bytes are used. A shorter key leaves the remaining keyBits at zero;
        ' an empty key gives an all-zero key.
        bitCount = IIf(Len(aa61) > 8, 8, Len(aa61))
        aa31(keyBytes, bitCount, keyBits)
        ' aa25 selects 56 of the 64 key bits, split into two 28-bit halves.
        For i = 0 To 55
            permutedKey(i) = keyBits(aa25(i))
        Next i
        For k = 0 To 27
            leftKey(k) = permutedKey(k)
        Next k
        For k = 0 To 27
            rightKey(k) = permutedKey(k + 28)
        Next k

        ' For each round k, both halves rotate left by aa29(k) places, and aa26 picks the 48
        ' round-key bits into aa21(·, k).
        For k = 1 To 16
            ' rotateTemp has two entries, so aa29(k) must be 1 or 2.
            For j = 0 To aa29(k) - 1
                rotateTemp(j) = leftKey(j)
            Next j

            ' A copy is taken so the shift can read the unshifted bits while leftKey is
            ' overwritten.
            upper = UBound(leftKey)
            ReDim copyBuffer(upper)
            For j = 0 To upper
                copyBuffer(j) = leftKey(j)
            Next j

            ' Example with aa29(k)=2: positions 0 to 25 take bits 2 to 27, and positions 26 and 27
            ' take the saved bits 0 and 1.
            For j = 0 To 28 - aa29(k) - 1
                leftKey(j) = copyBuffer(j + aa29(k))
            Next j
            For j = 0 To aa29(k) - 1
                leftKey(j + 28 - aa29(k)) = rotateTemp(j)
            Next j

            For j = 0 To aa29(k) - 1
                rotateTemp(j) = rightKey(j)
            Next j

            upper = UBound(rightKey)
            ReDim copyBuffer(upper)
            For j = 0 To upper
                copyBuffer(j) = rightKey(j)
            Next j

            For j = 0 To 28 - aa29(k) - 1
                rightKey(j) = copyBuffer(j + aa29(k))
            Next j
            For j = 0 To aa29(k) - 1
                rightKey(j + 28 - aa29(k)) = rotateTemp(j)
            Next j

            For j = 0 To 27
                subKey(j) = leftKey(j)
            Next j
            For j = 0 To 27
                subKey(j + 28) = rightKey(j)
            Next j

            ' The rotations carry over between rounds, so round k uses the sum of aa29(1..k).
            For i = 0 To 47
                aa21(i, k) = subKey(aa26(i))
            Next i
        Next k

        ' Blocks are read eight bytes at a time with no padding, so the buffer length must be a
        ' multiple of 8 or the last block reads past the end.
        totalLength = UBound(aa58) + 1

        For offset = 0 To totalLength - 1 Step 8
            For k = 0 To 7
                block(k) = aa58(k + offset)
            Next k

            ' CBC: plaintext = Decrypt(cipher block) XOR previous cipher block. previous starts at
            ' zero, so the first block uses a zero IV.
            aa47(block)
            For i = 0 To 7
                block(i) = block(i) Xor previous(i)
            Next i
            ' previous is taken from aa58 before it is overwritten, so it still holds ciphertext.
            For k = 0 To 7
                previous(k) = aa58(k + offset)
            Next k
            For k = 0 To 7
                aa58(k + offset) = block(k)
            Next k
            ' Reports when offset passes nextReport. Example with 800 bytes: at offset 0 percent
            ' is 0 and nextReport is 9, so the next report comes at offset 16 with percent 2.
            If offset >= nextReport Then
                percent = Int((offset / totalLength) * 100)
                nextReport = totalLength * ((percent + 1) / 100) + 1
                RaiseEvent aa20(percent)
            End If
        Next offset
        ' Bytes 8 to 11 of the decrypted data hold the payload length, least significant first;
        ' aea09 turns them into an Integer.
        dataLength = aea09(aa58(8), aa58(9), aa58(10), aa58(11))
        upper = UBound(aa58)
        ReDim copyBuffer(upper)
        For k = 0 To upper
            copyBuffer(k) = aa58(k)
        Next k
        ' Shifts the payload down by 12 bytes from a copy, since source and destination overlap.
        For k = 0 To dataLength - 1
            aa58(k) = copyBuffer(k + 12)
        Next k
        ' dataLength must be between 1 and totalLength − 12; zero or less fails the ReDim or the
        ' copy.
        ReDim Preserve aa58(dataLength - 1)

        ' Makes sure listeners always see 100 once, even when the last reported value was lower.
        If percent <> 100 Then
            RaiseEvent aa20(100)
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file aa59 into memory, decrypts it with aa56 and stores the result in aab_c.
    ''' </summary>
    Sub aa16(ByRef aa59 As String, Optional ByRef aa61 As String = "")
        Dim fileLength As Short
        Dim buffer() As Byte
        ' fileLength is a Short, so a file over 32767 bytes overflows here.
        fileLength = FileLen(aa59)
        ' Uses file number 1, so no other code may hold file number 1 open at this time.
        FileOpen(1, aa59, OpenMode.Binary)
        ReDim buffer(fileLength - 1)
        FileGet(1, buffer)
        FileClose(1)
        ' Set from the file size before decryption; ab11 resets it to the trimmed size when it
        ' runs.
        aab_c_iii = fileLength - 1
        aa56(buffer, aa61)
        aab_c = buffer
    End Sub

    ''' <summary>
    ''' True when FileLen succeeds; any error, such as a missing file, yields False.
    ''' </summary>
    Function FileExist(ByRef Filename As String) As Boolean
        On Error GoTo L0
        FileLen(Filename)
        FileExist = True
        Exit Function
L0:
        FileExist = False
    End Function

    ''' <summary>
    ''' Runs ab11 over aab_c with key ab15 and returns the bytes as a string, one Chr per byte.
    ''' </summary>
    Function ab04(ByRef ab15 As String)
        Dim text As String
        Dim buffer(aab_c_iii) As Byte

        ' Assigning an array copies the reference, so ab11 XORs aab_c itself. Because each ab11
        ' call restarts the keystream from ab01, a second call with the same key restores the
        ' original bytes.
        buffer = aab_c
        ab11(buffer, ab15)
        Dim bytes() As Byte
        Dim upper As Short
        Dim index As Integer
        bytes = buffer
        upper = UBound(bytes)
        text = ""
        ' Each byte becomes one character with Chr, so the string length equals the byte count.
        For index = 0 To upper
            text = text & Chr(bytes(index))
        Next index
        ab04 = text
    End Function

    ''' <summary>
    ''' RC4 keystream XOR applied to ab08 in place. The keystream always starts fresh from ab01, so
    ''' equal keys give equal streams. An empty key keeps the last schedule in ab01.
    ''' </summary>
    Sub ab11(ByRef ab08() As Byte, Optional ByRef ab15 As String = "")
        Dim index As Integer
        Dim state(255) As Short

        Dim length As Integer
        Dim pos As Integer
        Dim count As Integer
        Dim pos2 As Integer
        Dim nextReport As Integer
        Dim percent As Integer

        ' Rebuilds ab01 only when a key is given; ab26 also skips it when the key is unchanged.
        If Len(ab15) > 0 Then
            ab26(ab15)
        End If

        Dim upper As Short
        upper = UBound(ab01)
        If upper > 512 Then
            upper = 512
        End If
        ' After this loop pos is 256, so the first pos = (pos + 1) Mod 256 below gives 1, the
        ' usual RC4 starting index; pos2 starts at 0.
        For pos = 0 To upper
            state(pos) = ab01(pos)
        Next pos

        count = UBound(ab08)
        count += 1
        length = count

        aab_c_iii = count - 1

        Dim swap As Byte
        For index = 0 To count - 1
            ' PRGA step: advance i, add S[i] to j, swap S[i] and S[j], then XOR with S[(S[i] +
            ' S[j]) mod 256].
            pos = pos + 1
            pos = pos Mod 256
            pos2 = (pos2 + state(pos)) Mod 256
            swap = state(pos)
            state(pos) = state(pos2)
            state(pos2) = swap
            ab08(index) = ab08(index) Xor state((state(pos) + state(pos2)) Mod 256)

            ' Computes progress the same way as aa56, but raises no event.
            If index >= nextReport Then
                percent = Int((index / length) * 100)
                nextReport = length * ((percent + 1) / 100) + 1
            End If

        Next index

        ' Stores the processed buffer as the current aab_c.
        aab_c = ab08
    End Sub

    ''' <summary>
    ''' RC4 key schedule for key ab27 into ab01, cached by key text in ab02.
    ''' </summary>
    Sub ab26(ByRef ab27 As String)
        ' The same key as last time leaves ab01 as it is, which keeps repeated ab11 calls with one
        ' key cheap.
        If ab02 = ab27 Then
            Exit Sub
        End If
        ab02 = ab27

        Dim keyBytes() As Byte
        Dim keyLength As Integer
        Dim i As Integer
        Dim j As Integer
        Dim swap As Byte
        Dim length As Short
        Dim bytes() As Byte
        Dim text As String
        Dim index As Integer
        text = ab02
        length = Len(text)
        ReDim bytes(length - 1)
        For index = 1 To length
            bytes(index - 1) = Asc(Mid(text, index, 1))
        Next index
        keyBytes = bytes
        text = ab02
        length = Len(text)
        ReDim bytes(length - 1)
        For index = 1 To length
            bytes(index - 1) = Asc(Mid(text, index, 1))
        Next index
        keyBytes = bytes
        keyLength = Len(ab02)

        ' Identity permutation 0 to 255, then 256 swaps driven by the key bytes, cycling through
        ' the key with i Mod keyLength.
        For i = 0 To 255
            ab01(i) = i
        Next i
        ' keyLength must be at least 1, or i Mod keyLength divides by zero; ab11 only calls here
        ' with a non-empty key.
        For i = 0 To 255
            j = (j + ab01(i) + keyBytes(i Mod keyLength)) Mod 256
            swap = ab01(i)
            ab01(i) = ab01(j)
            ab01(j) = swap
        Next i
    End Sub

    ''' <summary>
    ''' Splits a 32-bit value into four bytes in ac06, least significant first. Example: -1 gives FF
    ''' FF FF FF, and &amp;H12345678 gives 78 56 34 12.
    ''' </summary>
    Sub ac05(ByRef tn As Object)
        ac06(0) = tn And &HFFS
        ac06(1) = (tn And &HFF00) \ &H100S
        ac06(2) = (tn And &HFF0000) \ &H10000
        ' Bits 24 to 30 are taken with a mask and the sign bit is added separately. The comparison
        ' yields True (-1), which And &H80S reduces to &H80, so negative values keep their top bit
        ' without overflowing the division.
        ac06(3) = ((tn And &H7F000000) \ &H1000000) Or _
            (((tn And Int32.MinValue) <> 0) And &H80S)
    End Sub

    ''' <summary>
    ''' Adds two Int32 values with 32-bit wraparound by adding their bytes with carry. Example:
    ''' &amp;H7FFFFFFF + 1 gives bytes 00 00 00 80, which aea09 turns into -2147483648.
    ''' </summary>
    Function aea04(ByVal aea07 As Int32, ByRef aea08 As Int32) As Int32
        Static firstBytes(3) As Byte
        Static secondBytes(3) As Byte
        Static sumBytes(3) As Byte
        Static i As Short
        Static sum As Int32
        Static carry As Int32
        Static j As Int32
        Dim tn As Object

        ' ac05 overwrites ac06, so each split is copied out before the next one.
        tn = aea07
        Call ac05(tn)
        aea07 = tn
        For i = 0 To 3
            firstBytes(i) = ac06(i)
        Next i

        tn = aea08
        Call ac05(tn)
        aea08 = tn
        For i = 0 To 3
            secondBytes(i) = ac06(i)
        Next i

        carry = 0

        ' Byte-wise addition from the low byte up; the carry out of the top byte is dropped,
        ' giving the wraparound.
        For j = 0 To 3
            sum = CInt(firstBytes(j)) + secondBytes(j) + carry
            sumBytes(j) = sum And &HFF
            carry = sum \ &H100
        Next j
        aea04 = aea09(sumBytes(0), sumBytes(1), sumBytes(2), sumBytes(3))
    End Function

    ''' <summary>
    ''' Combines four bytes, least significant first, into a signed Integer. Example: 10 00 00 00
    ''' gives 16.
    ''' </summary>
    Function aea09(ByRef aea001 As Byte, ByRef aea002 As Byte, ByRef aea003 As Byte, ByRef aea004 As Byte)
        Dim result As Integer
        Dim total As Double

        Dim parts(3) As Double
        Const Factor1 As Double = &H100L
        Const Factor2 As Double = &H10000L
        Const Factor3 As Double = &H1000000L

        parts(0) = aea001
        parts(1) = aea002
        parts(2) = aea003
        parts(3) = aea004

        ' The sum is built in Double so values of 2^31 or more do not overflow before the sign is
        ' handled.
        total = parts(3) * Factor3 + parts(2) * Factor2 + parts(1) * Factor1 + parts(0)

        ' Values above the threshold are read as two's complement. The complemented sum gives
        ' total − 2^32, so FF FF FF FF gives −1 and 00 00 00 80 gives −2147483648.
        If (total > 2147473647.0) Or (total < -2147473646.999999) Then
            parts(0) = 255 - aea001
            parts(1) = 255 - aea002
            parts(2) = 255 - aea003
            parts(3) = 255 - aea004

            total = -(parts(3) * Factor3 + parts(2) * Factor2 + parts(1) * Factor1 + parts(0)) - 1
        End If

        ' The small offset guards against a Double sum landing just below a whole number before
        ' CInt rounds it.
        result = CInt(total + 0.000001)
        aea09 = result
    End Function
    ''' <summary>
    ''' Puts the cursor in the code input box; any error, for example when the box cannot take
    ''' focus, is ignored.
    ''' </summary>
    Public Sub start_input()
        On Error Resume Next
        Form1.Text_InputCode.Focus()
    End Sub

    ''' <summary>
    ''' Repaints the chart and the info box through their Paint handlers.
    ''' </summary>
    Public Sub RefreshScreen()
        Form1.PictureBox1.Refresh()
        Form1.Pic_CloseInfo2.Refresh()
    End Sub

    ''' <summary>
    ''' Moves the price cursor to bar find_k. It erases the cursor at find_k_擦除, repaints the bars
    ''' and moving-average segments it covered along with the nearby grid lines and indicator
    ''' panels, and then rewrites the header strip and the info box.
    ''' </summary>
    Public Sub getDrawKlineInfo()

        Dim i1 As Integer, i8 As Integer
        Dim mpen As New Pen(Color.DimGray, 1)
        ' One Graphics and one font for every stroke below, released at the end.
        Dim g As Graphics = Form1.PictureBox1.CreateGraphics()
        Dim myfont As New Font("Arial", 9)


        ' find_k is clamped to the loaded bars 1..iii before any array is indexed with it.
        If find_k < 1 Then
            find_k = 1
        ElseIf find_k > iii Then
            find_k = iii
        End If


        ' The cursor line is yellow at the x where bar find_k is drawn.
        FindpriceLine_x = i_x(find_k)
        g.DrawLine(Pens.Yellow, FindpriceLine_x, FindpriceLine_y1, FindpriceLine_x, FindpriceLine_y2)

        ' The old cursor position is handled only when it differs from the new one. Drawing the
        ' old line in black erases it, and the grid and bars under it are then redrawn.
        If find_k_擦除 <> find_k Then
            mi(1) = i_x(find_k_擦除)
            g.DrawLine(Pens.Black, mi(1), FindpriceLine_y1, mi(1), FindpriceLine_y2)
            mpen.DashStyle = Drawing2D.DashStyle.Dot

            ' The dotted grid segments are redrawn across the span between the old and new x,
            ' widened by two bar steps on each side.
            If FindpriceLine_x < mi(1) Then
                mi(3) = FindpriceLine_x - (2 * picture_step)
                mi(4) = (mi(1) + 2 * picture_step)
            Else
                mi(4) = (FindpriceLine_x + 2 * picture_step)
                mi(3) = (mi(1) - 2 * picture_step)
            End If
            g.DrawLine(mpen, mi(3), XLine.Xline11_y, mi(4), XLine.Xline11_y)
            g.DrawLine(mpen, mi(3), XLine.Xline12_y, mi(4), XLine.Xline12_y)
            g.DrawLine(mpen, mi(3), XLine.Xline13_y, mi(4), XLine.Xline13_y)

            g.DrawLine(mpen, mi(3), XLine.xline21_y, mi(4), XLine.xline21_y)
            g.DrawLine(mpen, mi(3), XLine.xline20_y, mi(4), XLine.xline20_y)
            g.DrawLine(mpen, mi(3), XLine.xline31_y, mi(4), XLine.xline31_y)
            g.DrawLine(mpen, mi(3), XLine.xline30_y, mi(4), XLine.xline30_y)

            '重画Kline白印
            Dim x1 As Integer, y1 As Integer, y2 As Integer, y3 As Integer, y4 As Integer

            ' Bars are counted from draw_beg: offset i1 is bar draw_beg + i1, drawn at x00 − i1 *
            ' picture_step, the same x as i_x.
            i8 = draw_beg

            ' Only the bar under the old cursor and its two neighbours are redrawn, clamped to the
            ' offsets 0..view_i shown on screen.
            i_left_查价格重画 = find_k_擦除 - i8 - 1
            If i_left_查价格重画 < 0 Then i_left_查价格重画 = 0
            i_right_查价格重画 = find_k_擦除 - i8 + 1
            If i_right_查价格重画 > view_i Then i_right_查价格重画 = view_i
            ' Offsets beyond the oldest bar iii are skipped through continue7.
            For i1 = i_left_查价格重画 To i_right_查价格重画
                If i8 + i1 > iii Then GoTo continue7
                x1 = x00 - i1 * picture_step
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price(i8 + i1)
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_open(i8 + i1)
                y3 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_high(i8 + i1)
                y4 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_low(i8 + i1)

                ' An open at or below the close draws red and its body runs from the close (top)
                ' down to the open. Otherwise the bar draws lime from the open down to the close.
                ' Screen y grows downward, so a higher price has a smaller y.
                If price_open(i8 + i1) <= price(i8 + i1) Then

                    g.DrawLine(Pens.Red, x1, y3, x1, y4)
                    mi(1) = x1 - picture_b
                    mi(2) = y2
                    mi(3) = (2 * picture_b)
                    mi(4) = y1 - y2

                    ' A body of zero height or zero width cannot be filled, so a horizontal line
                    ' is drawn at the close instead.
                    If mi(4) <> 0 And (picture_b > 0) Then
                        g.FillRectangle(Brushes.Red, mi(1), mi(2), mi(3), mi(4))
                    Else
                        mi(5) = x1 + picture_b
                        ' With picture_b = 0 both ends coincide, so the line is drawn one pixel
                        ' long to keep it visible.
                        If mi(1) = mi(5) Then
                            g.DrawLine(Pens.Red, mi(1), mi(2), mi(5) + 1, mi(2))
                        Else
                            g.DrawLine(Pens.Red, mi(1), mi(2), mi(5), mi(2))
                        End If
                    End If
                Else
                    g.DrawLine(Pens.Lime, x1, y3, x1, y4)
                    mi(1) = x1 - picture_b
                    mi(2) = y1
                    mi(3) = (2 * picture_b)
                    mi(4) = y2 - y1

                    If mi(4) <> 0 And (picture_b > 0) Then
                        g.FillRectangle(Brushes.Lime, mi(1), mi(2), mi(3), mi(4))
                    Else
                        mi(5) = x1 + picture_b
                        If mi(1) = mi(5) Then
                            g.DrawLine(Pens.Lime, mi(1), mi(2), mi(5) + 1, mi(2))
                        Else
                            g.DrawLine(Pens.Lime, mi(1), mi(2), mi(5), mi(2))
                        End If
                    End If
                End If

                '--重画白K5
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_5days(i8 + i1)
                ' Each moving-average segment runs from this bar to the next older one, one step
                ' to the left.
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_5days(i8 + 1 + i1)
                ' The segment is drawn only when the bar has more older bars than the average
                ' spans. Both ends must also lie inside the main chart band, between Xline11_y and
                ' line1.Top; the same test applies to the 10, 30, 60, 120 and 250 lines below.
                If i8 + i1 + 1 + 5 < iii Then
                    If y1 > XLine.Xline11_y And y2 > XLine.Xline11_y And y1 < Form1.line1.Top And y2 < Form1.line1.Top Then
                        g.DrawLine(Pens.White, x1, y1, x1 - picture_step, y2)
                    End If
                End If

                '重画K10
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_10days(i8 + i1)
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_10days(i8 + 1 + i1)
                If i8 + i1 + 1 + 10 < iii Then
                    If y1 > XLine.Xline11_y And y2 > XLine.Xline11_y And y1 < Form1.line1.Top And y2 < Form1.line1.Top Then
                        g.DrawLine(Pens.LightSkyBlue, x1, y1, x1 - picture_step, y2)
                    End If
                End If

                '重画K30
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_30days(i8 + i1)
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_30days(i8 + 1 + i1)
                If i8 + i1 + 1 + 30 < iii Then
                    If y1 > XLine.Xline11_y And y2 > XLine.Xline11_y And y1 < Form1.line1.Top And y2 < Form1.line1.Top Then
                        g.DrawLine(Pens.Lime, x1, y1, x1 - picture_step, y2)
                    End If
                End If

                '重画K60
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_60days(i8 + i1)
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_60days(i8 + 1 + i1)
                If i8 + i1 + 1 + 60 < iii Then
                    If y1 > XLine.Xline11_y And y2 > XLine.Xline11_y And y1 < Form1.line1.Top And y2 < Form1.line1.Top Then
                        g.DrawLine(Pens.Fuchsia, x1, y1, x1 - picture_step, y2)
                    End If
                End If


                '重画K120
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_120days(i8 + i1)
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_120days(i8 + 1 + i1)
                If i8 + i1 + 1 + 120 < iii Then
                    If y1 > XLine.Xline11_y And y2 > XLine.Xline11_y And y1 < Form1.line1.Top And y2 < Form1.line1.Top Then
                        g.DrawLine(Pens.Cyan, x1, y1, x1 - picture_step, y2)
                    End If
                End If

                '重画K250
                y1 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_250days(i8 + i1)
                y2 = y00 - Pic1_DrawKline_high_Mod_Price_k * price_250days(i8 + 1 + i1)
                If i8 + i1 + 1 + 250 < iii Then
                    If y1 > XLine.Xline11_y And y2 > XLine.Xline11_y And y1 < Form1.line1.Top And y2 < Form1.line1.Top Then
                        g.DrawLine(Pens.Firebrick, x1, y1, x1 - picture_step, y2)
                    End If
                End If

continue7:

            Next i1
            ' Blacks out the text strips just below line1 and line2 so the indicator panels can
            ' write fresh captions.
            mi(1) = 220 * display_x_k
            mi(2) = 420 * display_x_k
            mi(3) = Form1.line1.Top + 1 * display_y_k
            mi(4) = 15 * display_y_k
            g.FillRectangle(Brushes.Black, mi(1), mi(3), mi(2), mi(4))
            mi(1) = 220 * display_x_k
            mi(2) = 420 * display_x_k
            mi(3) = Form1.line2.Top + 1 * display_y_k
            mi(4) = 15 * display_y_k
            g.FillRectangle(Brushes.Black, mi(1), mi(3), mi(2), mi(4))

            ' Each indicator name invalidates its panel and repaints it at once; 2 is the panel
            ' below line1 and 3 the one below line2.
            Select Case pic2_indexname
                Case "metadata_buy"
                    draw_metadata_buy(2)
                Case "metadata_sale"
                    draw_metadata_sale(2)
                Case "成交量"
                    draw_vol2(2)
                Case "成交额"
                    draw_vol3(2)
                Case "买卖K线"
                    draw_买卖K线(2)
            End Select

            Select Case pic3_indexname
                Case "metadata_buy"
                    draw_metadata_buy(3)
                Case "metadata_sale"
                    draw_metadata_sale(3)
                Case "成交量"
                    draw_vol2(3)
                Case "成交额"
                    draw_vol3(3)
                Case "买卖K线"
                    draw_买卖K线(3)
            End Select
        End If

        '画K线
        mi(1) = 730 * display_x_k
        ' Clears the header strip before writing the stock name or code.
        mi(2) = 15 * display_y_k
        g.FillRectangle(Brushes.Black, 1, 1, mi(1), mi(2))
        ' get_snamei_on = 0 shows the raw stockcode; otherwise the name at sname(snamei) is shown.
        If get_snamei_on = 0 Then
            g.DrawString(stockcode, myfont, Brushes.Red, 1, 1)
        Else
            g.DrawString(sname(snamei).name, myfont, Brushes.Red, 1, 1)
        End If
        '5、10、30、60、120、250
        g.DrawString(Format(price_5days(find_k), "###.##"), myfont, Brushes.White, 190 * display_x_k, 1)
        ' The values of the 5, 10, 30, 60, 120 and 250-bar averages at the cursor, each in the
        ' colour of its line.
        g.DrawString(Format(price_10days(find_k), "###.##"), myfont, Brushes.LightSkyBlue, 280 * display_x_k, 1)
        g.DrawString(Format(price_30days(find_k), "###.##"), myfont, Brushes.Lime, 370 * display_x_k, 1)
        g.DrawString(Format(price_60days(find_k), "###.##"), myfont, Brushes.Magenta, 460 * display_x_k, 1)
        g.DrawString(Format(price_120days(find_k), "###.##"), myfont, Brushes.Cyan, 550 * display_x_k, 1)
        g.DrawString(Format(price_250days(find_k), "###.##"), myfont, Brushes.Firebrick, 640 * display_x_k, 1)

        ' The info box uses its own Graphics, released right after drawing.
        Dim g2 As Graphics = Form1.Pic_CloseInfo2.CreateGraphics()
        draw_CloseInfo2(g2)
        g2.Dispose()
        g.Dispose()
        myfont.Dispose()
        mpen.Dispose()
    End Sub

    ''' <summary>
    ''' The info box values at find_k: date, close, open, high, low, volume, amount and the change
    ''' from the bar before. getDrawKlineInfo and both parts' Pic_CloseInfo2.Paint draw through it.
    ''' </summary>
    Public Sub draw_CloseInfo2(ByVal g As Graphics)
        Dim myfont As New Font("Arial", 9)
        ' Each value row is 16 units below the last, scaled by display_y_k, matching the captions
        ' of draw_CloseInfo1.
        g.Clear(Color.White)

        g.DrawString(stockdate(find_k), myfont, Brushes.Black, 1, 1)
        g.DrawString(Format(price(find_k), "###.###"), myfont, Brushes.Black, 1, 16 * display_y_k)
        g.DrawString(Format(price_open(find_k), "###.###"), myfont, Brushes.Black, 1, 32 * display_y_k)
        g.DrawString(Format(price_high(find_k), "###.###"), myfont, Brushes.Black, 1, 48 * display_y_k)
        g.DrawString(Format(price_low(find_k), "###.###"), myfont, Brushes.Black, 1, 64 * display_y_k)

        ' Volume is shown whole with the 手 unit; amount is divided by 10000 and shown with the 万
        ' unit.
        g.DrawString(Format(vol2(find_k), "###") + " 手", myfont, Brushes.Black, 1, 80 * display_y_k)
        g.DrawString(Format(vol3(find_k) / 10000, "###.#") + " 万", myfont, Brushes.Black, 1, 96 * display_y_k)


        ' The oldest loaded bar has no bar before it, so it shows no change.
        If find_k >= iii Then
        ElseIf (price(find_k) > price(find_k + 1)) Then
            ' Bars are newest first, so find_k + 1 is the bar before. Example: closes 10.5 now and
            ' 10 before give mx(1) = 5, shown in red as " +5%".
            mx(1) = (100 * (price(find_k) - price(find_k + 1)) / price(find_k + 1))
            ' Rises above 1% get a leading space; equal closes go to the green branch.
            If (mx(1) > 1.0) Then
                ms(2) = " +" + Format(mx(1), "###.###") + "%"
            Else
                ms(2) = "+" + Format(mx(1), "###.###") + "%"
            End If
            g.DrawString(ms(2), myfont, Brushes.Red, 1, 112 * display_y_k)
        Else
            ' The same percentage for a fall, shown in green with a minus sign.
            mx(1) = (100 * (-price(find_k) + price(find_k + 1)) / price(find_k + 1))
            If (mx(1) > 1.0) Then
                ms(2) = "-" + Format(mx(1), "###.###") + "%"
            Else
                ms(2) = "-" + Format(mx(1), "###.###") + "%"
            End If
            g.DrawString(ms(2), myfont, Brushes.Green, 1, 112 * display_y_k)
        End If

        myfont.Dispose()
    End Sub

    ''' <summary>
    ''' The caption of each row of the info box, at the heights draw_CloseInfo2 writes the values.
    ''' </summary>
    Public Sub draw_CloseInfo1(ByVal g As Graphics)
        Dim i As Integer
        ' Eight captions: date, close, open, high, low, volume, amount and change.
        Dim caption() As String = {"日期", "收盘", "开盘", "最高", "最低", "成交量", "成交额", "涨跌幅"}
        Dim myfont As New Font("Arial", 9)

        g.Clear(Color.White)
        For i = 0 To 7
            ' Row i is at 1 + 16·i·display_y_k, level with draw_CloseInfo2's value rows.
            g.DrawString(caption(i), myfont, Brushes.Black, 1, 1 + 16 * i * display_y_k)
        Next i
        myfont.Dispose()
    End Sub

    ''' <summary>
    ''' The x of bar k as Paint places it: bar draw_beg at x00, each older bar one step to the left.
    ''' </summary>
    Public Function i_x(ByVal k As Long) As Integer
        ' Example: x00 = 700, picture_step = 6 and draw_beg = 10 put bar 12 at 700 − 2·6 = 688;
        ' bars newer than draw_beg land right of x00.
        i_x = x00 - (k - draw_beg) * picture_step
    End Function

    ''' <summary>
    ''' Panel n (2: line1 to line2, 3: line2 to the bottom) is painted again by PictureBox1's Paint,
    ''' which draws the indicator that pic2_indexname or pic3_indexname names there.
    ''' </summary>
    Sub 重画指标区(ByVal n As Integer)
        ' Any n other than 2 is treated as panel 3. Update forces the Paint to run now rather than
        ' when the message queue gets to it.
        If n = 2 Then
            Form1.PictureBox1.Invalidate(New Rectangle(0, Form1.line1.Top, view_x, Form1.line2.Top - Form1.line1.Top))
        Else
            Form1.PictureBox1.Invalidate(New Rectangle(0, Form1.line2.Top, view_x, view_y - Form1.line2.Top))
        End If
        Form1.PictureBox1.Update()
    End Sub

    Public Sub draw_metadata_buy(ByVal n As Integer)
        重画指标区(n)
    End Sub

    Public Sub draw_metadata_sale(ByVal n As Integer)
        重画指标区(n)
    End Sub

    Public Sub draw_vol2(ByVal n As Integer)
        重画指标区(n)
    End Sub

    Public Sub draw_vol3(ByVal n As Integer)
        重画指标区(n)
    End Sub

    Public Sub draw_买卖K线(ByVal n As Integer)
        重画指标区(n)
    End Sub

    ''' <summary>
    ''' Moves the view n bars: positive to older bars (as Left moves find_k), negative to newer.
    ''' draw_beg stays between the newest bar 1 and the oldest bar iii.
    ''' </summary>
    Sub K线移动(ByVal n As Integer)
        ' Example: draw_beg = 5 with n = −10 gives −5, clamped to 1.
        draw_beg = draw_beg + n
        If draw_beg > iii Then draw_beg = iii
        If draw_beg < 1 Then draw_beg = 1
    End Sub

    ''' <summary>
    ''' n_移动K线速率 bars per call; the 大 versions move five times as far.
    ''' </summary>
    Public Sub 渐快式左移()
        K线移动(n_移动K线速率)
    End Sub

    Public Sub 渐快式右移()
        K线移动(-n_移动K线速率)
    End Sub

    Public Sub 大渐快式左移()
        K线移动(5 * n_移动K线速率)
    End Sub

    Public Sub 大渐快式右移()
        K线移动(-5 * n_移动K线速率)
    End Sub

    ''' <summary>
    ''' One screen of view_i bars toward older data, then a repaint; 下页 moves the same distance back
    ''' toward newer bars.
    ''' </summary>
    Public Sub 上页()
        K线移动(view_i)
        RefreshScreen()
    End Sub

    Public Sub 下页()
        K线移动(-view_i)
        RefreshScreen()
    End Sub

    '放大、缩小：Paint 所列的K线宽度
    Public K线宽度() As Integer = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 14, 18, 22}

    ''' <summary>
    ''' Zooms in to the next listed width above picture_step, so 10 becomes 14 and 12 also becomes
    ''' 14. At 22 or more nothing changes.
    ''' </summary>
    Public Sub 向上()
        Dim i As Integer
        For i = 0 To K线宽度.Length - 1
            If K线宽度(i) > picture_step Then picture_step = K线宽度(i) : Exit For
        Next i
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' Zooms out to the next listed width below picture_step, so 14 becomes 10; at 1 nothing
    ''' changes.
    ''' </summary>
    Public Sub 向下()
        Dim i As Integer
        For i = K线宽度.Length - 1 To 0 Step -1
            If K线宽度(i) < picture_step Then picture_step = K线宽度(i) : Exit For
        Next i
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' The main page the program opens on: sh1a0001 at the start's period, cursor off, newest bars
    ''' in view (Data_Initialize sets draw_beg to 1).
    ''' </summary>
    Public Sub 返回上一主页()
        ' Loads the default code with the current adjustment and period switches and clears the
        ' cursor mode before repainting.
        jet_10000_beginset7()
        stockcode = "sh1a0001"
        get_snamei(stockcode)
        FindPriceState = False
        Data_Initialize(stockcode, fq_开关, zq_开关)
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' Loads bars for tcode from old_data and new_data_free into the day-indexed stock() calendar
    ''' and compacts them oldest first. It optionally applies rights and dividend adjustment (t复权 =
    ''' "复权") and optionally folds the bars into weeks or months (t周期). Finally it fills the display
    ''' arrays newest first, with iii as the bar count.
    ''' </summary>
    Public Sub Data_Initialize(ByVal tcode As String, ByVal t复权 As String, ByVal t周期 As String)
        Dim t As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer

        Dim price_new(11580) As Double
        Dim price_open_new(11580) As Double
        Dim price_high_new(11580) As Double
        Dim price_low_new(11580) As Double
        Dim vol2_new(11580) As Double
        Dim vol3_new(11580) As Double
        Dim POS_new(11580) As Integer
        Dim strdate(3000) As String
        Dim sg(3000) As Double
        Dim pg(3000) As Double
        Dim pgj(3000) As Double
        Dim fh(3000) As Double
        Dim strdate_iii As Integer

        Dim Q_p_new(11580) As Double
        Dim Q_vol2_new(11580) As Double
        Dim strwork(11580) As String
        Dim dsc_pow_type_01(11580) As dsc_pow_type
        Dim fprice As Double
        Dim fx As Integer
        Dim tdate1 As Date
        Dim tdate2 As Date
        Dim tdate3 As Date
        Dim findate As Boolean
        findate = False

        ' The view resets to the newest bar with the cursor on it.
        picture_beg = 0
        draw_beg = 1
        find_k = draw_beg

        ' datebeg is slot 0 of the calendar, so slot n is the day n days after it. mid_iii is the
        ' slot of datemid, where the two files meet.
        datebeg = CDate(Val("1") & _
                            Val("9") & Val("9") & Val("0") & "/" & Val("1") & Val("2") & "/" & Val("1") & Val("8"))

        datemid = CDate(Val("2") & _
                            Val("0") & Val("0") & Val("5") & "/" & Val("6") & "/" & Val("3") & Val("0"))
        mid_iii = DateDiff("d", datebeg, datemid)

        ' A close of −999 marks a calendar day without data; only closes above 0.001 count as
        ' bars.
        For i = 1 To 11580
            stock(i).close = -999
        Next i
        tcode = tcode.ToLower

        ' An absent file is simply skipped; findate records whether either file was read.
        If (System.IO.File.Exists(mypath & "\Data\old_data\" & tcode)) Then 'old_data
            Dim fs As New IO.FileStream(mypath & "\Data\old_data\" & tcode, IO.FileMode.Open, IO.FileAccess.Read)
            Dim BinR As New IO.BinaryReader(fs)

            Dim j1 As Long
            Dim j2 As Integer
            ' Records are 38 bytes (six Singles plus 14 reserve bytes), but the last record has no
            ' reserve bytes, hence the + 14. Example: 100 bytes = 38 + 38 + 24 gives (100 + 14) \
            ' 38 = 3 records.
            j1 = (fs.Length + 14) \ 38
            j2 = 0
            For i = 1 To j1
                j2 += 1
                With BinR
                    use_stock0.open = .ReadSingle()
                    use_stock0.high = .ReadSingle()
                    use_stock0.low = .ReadSingle()
                    use_stock0.close = .ReadSingle()
                    use_stock0.VOL = .ReadSingle()
                    use_stock0.AMOUNT = .ReadSingle()
                    ' The reserve bytes are read only between records, since the last record has
                    ' none.
                    If i < j1 Then
                        use_stock0.reserve1 = .ReadInt16()
                        use_stock0.reserve2 = .ReadInt32()
                        use_stock0.reserve3 = .ReadInt64()
                    End If
                    ' Every record, even one without a price, advances j2, so each record is one
                    ' calendar day.
                    If use_stock0.close > 0.001 Then
                        ' old_data runs backward from datemid: record 1 goes to slot mid_iii,
                        ' record 2 to mid_iii − 1, and so on. Slots above u_期限 are ignored.
                        i1 = mid_iii - j2 + 1
                        If u_期限 >= i1 Then stock(i1) = use_stock0
                    End If
                End With
            Next i
            BinR.Close()
            fs.Close()
            findate = True
        End If

        If (System.IO.File.Exists(mypath & "\Data\new_data_free\" & tcode)) Then 'new_data_free
            Dim fs As New IO.FileStream(mypath & "\Data\new_data_free\" & tcode, IO.FileMode.Open, IO.FileAccess.Read)
            Dim BinR As New IO.BinaryReader(fs)

            Dim j1 As Long
            Dim j2 As Integer
            j1 = (fs.Length + 14) \ 38
            j2 = 0
            For i = 1 To j1
                j2 += 1
                With BinR
                    use_stock0.open = .ReadSingle()
                    use_stock0.high = .ReadSingle()
                    use_stock0.low = .ReadSingle()
                    use_stock0.close = .ReadSingle()
                    use_stock0.VOL = .ReadSingle()
                    use_stock0.AMOUNT = .ReadSingle()
                    If i < j1 Then
                        use_stock0.reserve1 = .ReadInt16()
                        use_stock0.reserve2 = .ReadInt32()
                        use_stock0.reserve3 = .ReadInt64()
                    End If

                    If use_stock0.close > 0.001 Then
                        ' new_data_free runs forward: record 1 goes to slot mid_iii + 1, so the
                        ' two files join without overlap.
                        i1 = mid_iii + j2
                        If u_期限 >= i1 Then stock(i1) = use_stock0
                    End If
                End With
            Next i
            BinR.Close()
            fs.Close()
            findate = True
        End If


        If (findate) Then

            i1 = 0
            ' Compacts the calendar into bars 1..iii, oldest first. strwork keeps each bar's date
            ' as text, and POS_new maps a calendar slot to its bar number (0 for no bar).
            For t = 1 To 11580
                If stock(t).close > 0.001 Then
                    i1 = i1 + 1
                    strwork(i1) = DateAdd("d", t, datebeg)
                    price_new(i1) = stock(t).close
                    price_open_new(i1) = stock(t).open
                    price_high_new(i1) = stock(t).high
                    price_low_new(i1) = stock(t).low
                    vol2_new(i1) = stock(t).VOL
                    vol3_new(i1) = stock(t).AMOUNT


                    POS_new(t) = i1
                End If
            Next
            iii = i1
            ' Bar 0 copies bar 1 so the adjustment formula's price_new(i − 1) has a value at i =
            ' 1.
            price_new(0) = price_new(1)
            'end K矩阵赋值
            '附权附息处理
            If iii >= 1 Then

                If t复权 = "复权" Then
                    For i1 = 1 To 11580
                        ' An sg of 9999 marks a day without an event; real events for tcode are
                        ' placed on the slot of their intdate.
                        dsc_pow_type_01(i1).sg = 9999
                    Next
                    For i1 = 1 To pow_iii
                        If tcode = pow(i1).code.ToLower Then
                            If pow(i1).intdate > 0 Then
                                dsc_pow_type_01(pow(i1).intdate) = pow(i1)
                            End If
                        End If
                    Next
                    strdate_iii = 0
                    ' Lists the events in date order with their ratios sg and pg, price pgj and
                    ' payout fh.
                    For i1 = 1 To 11580
                        If dsc_pow_type_01(i1).sg < 9990 Then
                            strdate_iii += 1
                            strdate(strdate_iii) = DateAdd("d", i1, datebeg)
                            sg(strdate_iii) = dsc_pow_type_01(i1).sg
                            pg(strdate_iii) = dsc_pow_type_01(i1).pg
                            pgj(strdate_iii) = dsc_pow_type_01(i1).pgj
                            fh(strdate_iii) = dsc_pow_type_01(i1).fh
                        End If
                    Next
                    If strdate_iii > 0 Then
                        ' Q_p_new(i) is the price factor that takes effect at bar i, and
                        ' Q_vol2_new(i) the volume factor. Both start at 1.
                        For t = 0 To iii
                            Q_p_new(t) = 1
                            Q_vol2_new(t) = 1
                        Next
                        For i1 = 1 To strdate_iii
                            datebeg_x = CDate(strdate(i1))
                            t = datebeg_x.ToOADate() - datebeg.ToOADate()
                            If t >= 0 Then
                                i = POS_new(t)
                                If i >= 1 And i <= iii Then
                                    ' The factor is the previous close over the ex-rights price
                                    ' (prev − fh + pg·pgj) / (1 + sg + pg). Example: prev 10, fh
                                    ' 0.5, sg 0.5, pg 0 gives 9.5 / 1.5 ≈ 6.333 and a factor of
                                    ' about 1.579.
                                    Q_p_new(i) = price_new(i - 1) / ((price_new(i - 1) - fh(i1) + pg(i1) * pgj(i1)) / (1 + sg(i1) + pg(i1)))
                                    Q_vol2_new(i) = 1 / (1 + sg(i1) + pg(i1))
                                Else
                                    ' An event on a day without a bar counts only if it falls
                                    ' strictly between the first and last bar dates. It then takes
                                    ' effect at the first bar after it.
                                    tdate1 = strdate(i1)
                                    tdate2 = strwork(iii)
                                    tdate3 = strwork(1)

                                    If tdate1 < tdate2 And (tdate1 > tdate3) Then
                                        For i2 = 1 To iii
                                            tdate2 = strwork(i2)
                                            If tdate2 > tdate1 Then
                                                datebeg_x = strwork(i2)
                                                fx = datebeg_x.ToOADate() - datebeg.ToOADate()
                                                i = POS_new(fx)
                                                ' Setting i2 past iii ends the search at the first
                                                ' later bar.
                                                i2 = iii + 10
                                            End If
                                        Next i2

                                        ' Several events landing on one bar multiply their
                                        ' factors.
                                        If Q_p_new(i) = 1 Then
                                            Q_p_new(i) = price_new(i - 1) / ((price_new(i - 1) - fh(i1) + pg(i1) * pgj(i1)) / (1 + sg(i1) + pg(i1)))
                                            Q_vol2_new(i) = 1 / (1 + sg(i1) + pg(i1))
                                        Else
                                            Q_p_new(i) = Q_p_new(i) * (price_new(i - 1) / ((price_new(i - 1) - fh(i1) + pg(i1) * pgj(i1)) / (1 + sg(i1) + pg(i1))))
                                            Q_vol2_new(i) = Q_vol2_new(i) * 1 / (1 + sg(i1) + pg(i1))
                                        End If
                                    End If
                                End If
                            End If
                        Next i1

                        ' Running product of the factors from bar 0, so each bar carries all
                        ' events up to and including itself.
                        For i1 = 1 To iii
                            Q_p_new(i1) = Q_p_new(i1) * Q_p_new(i1 - 1)
                            Q_vol2_new(i1) = Q_vol2_new(i1) * Q_vol2_new(i1 - 1)
                        Next i1
                        ' After multiplying, prices are rescaled by fprice so the newest close
                        ' keeps its raw value; in effect older bars are divided by the later
                        ' factors. Example: closes 10, 10, 6.5 with factor 1.579 at bar 3 give
                        ' 6.33, 6.33, 6.5.
                        fprice = price_new(iii)
                        For i1 = 1 To iii
                            price_open_new(i1) = price_open_new(i1) * (Q_p_new(i1))
                            price_high_new(i1) = price_high_new(i1) * (Q_p_new(i1))
                            price_low_new(i1) = price_low_new(i1) * (Q_p_new(i1))
                            price_new(i1) = price_new(i1) * (Q_p_new(i1))

                            ' Volumes are divided by the newest bar's cumulative factor, so the
                            ' newest volume is unchanged and older volumes are multiplied by 1 +
                            ' sg + pg. Amounts are not adjusted.
                            vol2_new(i1) = vol2_new(i1) * Q_vol2_new(i1) / Q_vol2_new(iii)
                        Next
                        ' price_new(iii) is already adjusted here, so fprice is the raw newest
                        ' close over the adjusted one.
                        fprice = fprice / price_new(iii)
                        For i1 = 1 To iii
                            price_open_new(i1) = price_open_new(i1) * (fprice)
                            price_high_new(i1) = price_high_new(i1) * (fprice)
                            price_low_new(i1) = price_low_new(i1) * (fprice)
                            price_new(i1) = price_new(i1) * (fprice)
                        Next
                    End If
                End If
                '附权附息处理end


                If (t周期 = "周") Then
                    ' The daily bars go into the display arrays newest first before
                    ' get_week_position runs.
                    For i1 = 1 To iii
                        t = iii - i1 + 1
                        stockdate(i1) = strwork(t)

                        price(i1) = price_new(t)
                        price_open(i1) = price_open_new(t)
                        price_high(i1) = price_high_new(t)
                        price_low(i1) = price_low_new(t)
                        vol2(i1) = vol2_new(t)
                        vol3(i1) = vol3_new(t)
                    Next
                    get_week_position()
                    If iii > 1 Then
                        ' The week arrays are reversed into the oldest-first *_new arrays, so the
                        ' common copy below can treat them like daily bars; iii becomes the week
                        ' count.
                        For i1 = 1 To week_iii
                            t = week_iii - i1 + 1
                            strwork(i1) = week_date(t)
                            price_open_new(i1) = week_price_open(t)
                            price_high_new(i1) = week_price_high(t)
                            price_low_new(i1) = week_price_low(t)
                            price_new(i1) = week_price(t)
                            vol2_new(i1) = week_vol2(t)
                            vol3_new(i1) = week_vol3(t)

                        Next
                        ' With one bar or none the weekly fold is skipped and the daily bars stay.
                        iii = week_iii
                    End If
                ElseIf t周期 = "月" Then
                    ' The same steps as the weekly branch, using get_month_position and the month
                    ' arrays.
                    For i1 = 1 To iii
                        t = iii - i1 + 1
                        stockdate(i1) = strwork(t)

                        price(i1) = price_new(t)
                        price_open(i1) = price_open_new(t)
                        price_high(i1) = price_high_new(t)
                        price_low(i1) = price_low_new(t)
                        vol2(i1) = vol2_new(t)
                        vol3(i1) = vol3_new(t)
                    Next
                    get_month_position()
                    If iii > 1 Then
                        For i1 = 1 To month_iii
                            t = month_iii - i1 + 1
                            strwork(i1) = month_date(t)
                            price_open_new(i1) = month_price_open(t)
                            price_high_new(i1) = month_price_high(t)
                            price_low_new(i1) = month_price_low(t)
                            price_new(i1) = month_price(t)
                            vol2_new(i1) = month_vol2(t)
                            vol3_new(i1) = month_vol3(t)

                        Next
                        iii = month_iii
                    End If
                End If
                ' Refreshes bar 0 after a possible fold to weeks or months.
                price_new(0) = price_new(1)
                ' Final copy into the display arrays, newest at index 1, so bar 1 is the newest
                ' and bar iii the oldest.
                For i1 = 1 To iii
                    t = iii - i1 + 1
                    stockdate(i1) = strwork(t)
                    price(i1) = price_new(t)
                    price_open(i1) = price_open_new(t)
                    price_high(i1) = price_high_new(t)
                    price_low(i1) = price_low_new(t)
                    vol2(i1) = vol2_new(t)
                    vol3(i1) = vol3_new(t)

                    ' Writes each displayed bar back into its calendar slot by date, so stock()
                    ' holds the adjusted (and possibly weekly or monthly) values.
                    datebeg_x = stockdate(i1)
                    i = datebeg_x.ToOADate() - datebeg.ToOADate()
                    stock(i).close = price(i1)
                    stock(i).high = price_high(i1)
                    stock(i).low = price_low(i1)
                    stock(i).open = price_open(i1)
                    stock(i).VOL = vol2(i1)
                    stock(i).AMOUNT = vol3(i1)
                Next

                ' Computed after the display arrays are complete.
                zavenge_all()
                ' The buy-sell K line is recomputed when a panel shows it, except during automatic
                ' stock selection; with both panels showing it, it is computed twice.
                If Not 自动选股状态 Then

                    Select Case pic2_indexname
                        Case "买卖K线"
                            get_买卖K线()
                    End Select

                    Select Case pic3_indexname
                        Case "买卖K线"
                            get_买卖K线()
                    End Select

                End If

            End If


        End If
    End Sub

    ''' <summary>
    ''' Same as Data_Initialize, but reads only the new_data_free file, so the calendar holds bars
    ''' from mid_iii + 1 onward.
    ''' </summary>
    Public Sub Data_Initialize_只读new_data_free(ByVal tcode As String, ByVal t复权 As String, ByVal t周期 As String)
        Dim t As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer

        Dim price_new(11580) As Double
        Dim price_open_new(11580) As Double
        Dim price_high_new(11580) As Double
        Dim price_low_new(11580) As Double
        Dim vol2_new(11580) As Double
        Dim vol3_new(11580) As Double
        Dim POS_new(11580) As Integer
        Dim strdate(3000) As String
        Dim sg(3000) As Double
        Dim pg(3000) As Double
        Dim pgj(3000) As Double
        Dim fh(3000) As Double
        Dim strdate_iii As Integer

        Dim Q_p_new(11580) As Double
        Dim Q_vol2_new(11580) As Double
        Dim strwork(11580) As String
        Dim dsc_pow_type_01(11580) As dsc_pow_type
        Dim fprice As Double
        Dim fx As Integer
        Dim tdate1 As Date
        Dim tdate2 As Date
        Dim tdate3 As Date


        Dim findate As Boolean
        findate = False

        ' Resets the view to the newest bar, as in Data_Initialize.
        picture_beg = 0
        draw_beg = 1
        find_k = draw_beg

        datebeg = CDate(Val("1") & _
                            Val("9") & Val("9") & Val("0") & "/" & Val("1") & Val("2") & "/" & Val("1") & Val("8"))

        datemid = CDate(Val("2") & _
                            Val("0") & Val("0") & Val("5") & "/" & Val("6") & "/" & Val("3") & Val("0"))
        tcode = tcode.ToLower()
        mid_iii = DateDiff("d", datebeg, datemid)

        For i = 1 To 11580
            stock(i).close = -999
        Next i

        'load new_data_free---------------------------------------
        If (System.IO.File.Exists(mypath & "\Data\new_data_free\" & tcode)) Then 'new_data_free
            ' Same 38-byte record layout as Data_Initialize, with a 24-byte last record.
            Dim fs As New IO.FileStream(mypath & "\Data\new_data_free\" & tcode, IO.FileMode.Open, IO.FileAccess.Read)
            Dim BinR As New IO.BinaryReader(fs)

            Dim j1 As Long
            Dim j2 As Integer
            j1 = (fs.Length + 14) \ 38
            j2 = 0
            For i = 1 To j1
                j2 += 1
                With BinR
                    use_stock0.open = .ReadSingle()
                    use_stock0.high = .ReadSingle()
                    use_stock0.low = .ReadSingle()
                    use_stock0.close = .ReadSingle()
                    use_stock0.VOL = .ReadSingle()
                    use_stock0.AMOUNT = .ReadSingle()
                    If i < j1 Then
                        use_stock0.reserve1 = .ReadInt16()
                        use_stock0.reserve2 = .ReadInt32()
                        use_stock0.reserve3 = .ReadInt64()
                    End If

                    If use_stock0.close > 0.001 Then
                        ' Record j2 goes to slot mid_iii + j2; slots above u_期限 are ignored.
                        i1 = mid_iii + j2
                        If u_期限 >= i1 Then stock(i1) = use_stock0
                    End If
                End With
            Next i
            BinR.Close()
            fs.Close()
            findate = True
        End If

        ' From here on the steps match Data_Initialize: compact, adjust, fold into periods, copy
        ' newest first.
        If (findate) Then

            i1 = 0
            For t = 1 To 11580
                If stock(t).close > 0.001 Then
                    i1 = i1 + 1
                    strwork(i1) = DateAdd("d", t, datebeg)
                    price_new(i1) = stock(t).close
                    price_open_new(i1) = stock(t).open
                    price_high_new(i1) = stock(t).high
                    price_low_new(i1) = stock(t).low
                    vol2_new(i1) = stock(t).VOL
                    vol3_new(i1) = stock(t).AMOUNT


                    POS_new(t) = i1
                End If
            Next
            iii = i1
            price_new(0) = price_new(1)
            'end K矩阵赋值
            '附权附息处理
            If iii >= 1 Then

                If t复权 = "复权" Then
                    For i1 = 1 To 11580
                        dsc_pow_type_01(i1).sg = 9999
                    Next
                    For i1 = 1 To pow_iii
                        If tcode = pow(i1).code.ToLower Then
                            If pow(i1).intdate > 0 Then
                                dsc_pow_type_01(pow(i1).intdate) = pow(i1)
                            End If
                        End If
                    Next
                    strdate_iii = 0
                    For i1 = 1 To 11580
                        If dsc_pow_type_01(i1).sg < 9990 Then
                            strdate_iii += 1
                            strdate(strdate_iii) = DateAdd("d", i1, datebeg)
                            sg(strdate_iii) = dsc_pow_type_01(i1).sg
                            pg(strdate_iii) = dsc_pow_type_01(i1).pg
                            pgj(strdate_iii) = dsc_pow_type_01(i1).pgj
                            fh(strdate_iii) = dsc_pow_type_01(i1).fh
                        End If
                    Next
                    If strdate_iii > 0 Then
                        For t = 0 To iii
                            Q_p_new(t) = 1
                            Q_vol2_new(t) = 1
                        Next
                        For i1 = 1 To strdate_iii
                            datebeg_x = CDate(strdate(i1))
                            t = datebeg_x.ToOADate() - datebeg.ToOADate()
                            If t >= 0 Then
                                i = POS_new(t)
                                If i >= 1 And i <= iii Then
                                    ' Same ex-rights factor: previous close over (prev − fh +
                                    ' pg·pgj) / (1 + sg + pg).
                                    Q_p_new(i) = price_new(i - 1) / ((price_new(i - 1) - fh(i1) + pg(i1) * pgj(i1)) / (1 + sg(i1) + pg(i1)))
                                    Q_vol2_new(i) = 1 / (1 + sg(i1) + pg(i1))
                                Else
                                    tdate1 = strdate(i1)
                                    tdate2 = strwork(iii)
                                    tdate3 = strwork(1)

                                    If tdate1 < tdate2 And (tdate1 > tdate3) Then
                                        For i2 = 1 To iii
                                            tdate2 = strwork(i2)
                                            If tdate2 > tdate1 Then
                                                datebeg_x = strwork(i2)
                                                fx = datebeg_x.ToOADate() - datebeg.ToOADate()
                                                i = POS_new(fx)
                                                i2 = iii + 10
                                            End If
                                        Next i2

                                        If Q_p_new(i) = 1 Then
                                            Q_p_new(i) = price_new(i - 1) / ((price_new(i - 1) - fh(i1) + pg(i1) * pgj(i1)) / (1 + sg(i1) + pg(i1)))
                                            Q_vol2_new(i) = 1 / (1 + sg(i1) + pg(i1))
                                        Else
                                            Q_p_new(i) = Q_p_new(i) * (price_new(i - 1) / ((price_new(i - 1) - fh(i1) + pg(i1) * pgj(i1)) / (1 + sg(i1) + pg(i1))))
                                            Q_vol2_new(i) = Q_vol2_new(i) * 1 / (1 + sg(i1) + pg(i1))
                                        End If
                                    End If
                                End If
                            End If
                        Next i1

                        For i1 = 1 To iii
                            Q_p_new(i1) = Q_p_new(i1) * Q_p_new(i1 - 1)
                            Q_vol2_new(i1) = Q_vol2_new(i1) * Q_vol2_new(i1 - 1)
                        Next i1
                        ' Rescales so the newest close keeps its raw value and older bars are
                        ' adjusted.
                        fprice = price_new(iii)
                        For i1 = 1 To iii
                            price_open_new(i1) = price_open_new(i1) * (Q_p_new(i1))
                            price_high_new(i1) = price_high_new(i1) * (Q_p_new(i1))
                            price_low_new(i1) = price_low_new(i1) * (Q_p_new(i1))
                            price_new(i1) = price_new(i1) * (Q_p_new(i1))

                            vol2_new(i1) = vol2_new(i1) * Q_vol2_new(i1) / Q_vol2_new(iii)
                        Next
                        fprice = fprice / price_new(iii)
                        For i1 = 1 To iii
                            price_open_new(i1) = price_open_new(i1) * (fprice)
                            price_high_new(i1) = price_high_new(i1) * (fprice)
                            price_low_new(i1) = price_low_new(i1) * (fprice)
                            price_new(i1) = price_new(i1) * (fprice)
                        Next
                    End If
                End If
                '附权附息处理end


                If (t周期 = "周") Then
                    For i1 = 1 To iii
                        t = iii - i1 + 1
                        stockdate(i1) = strwork(t)

                        price(i1) = price_new(t)
                        price_open(i1) = price_open_new(t)
                        price_high(i1) = price_high_new(t)
                        price_low(i1) = price_low_new(t)
                        vol2(i1) = vol2_new(t)
                        vol3(i1) = vol3_new(t)
                    Next
                    get_week_position()
                    If iii > 1 Then
                        For i1 = 1 To week_iii
                            t = week_iii - i1 + 1
                            strwork(i1) = week_date(t)
                            price_open_new(i1) = week_price_open(t)
                            price_high_new(i1) = week_price_high(t)
                            price_low_new(i1) = week_price_low(t)
                            price_new(i1) = week_price(t)
                            vol2_new(i1) = week_vol2(t)
                            vol3_new(i1) = week_vol3(t)

                        Next
                        iii = week_iii
                    End If
                ElseIf t周期 = "月" Then
                    For i1 = 1 To iii
                        t = iii - i1 + 1
                        stockdate(i1) = strwork(t)

                        price(i1) = price_new(t)
                        price_open(i1) = price_open_new(t)
                        price_high(i1) = price_high_new(t)
                        price_low(i1) = price_low_new(t)
                        vol2(i1) = vol2_new(t)
                        vol3(i1) = vol3_new(t)
                    Next
                    get_month_position()
                    If iii > 1 Then
                        For i1 = 1 To month_iii
                            t = month_iii - i1 + 1
                            strwork(i1) = month_date(t)
                            price_open_new(i1) = month_price_open(t)
                            price_high_new(i1) = month_price_high(t)
                            price_low_new(i1) = month_price_low(t)
                            price_new(i1) = month_price(t)
                            vol2_new(i1) = month_vol2(t)
                            vol3_new(i1) = month_vol3(t)

                        Next
                        iii = month_iii
                    End If
                End If
                price_new(0) = price_new(1)
                ' Display arrays newest first, written back into stock() by date.
                For i1 = 1 To iii
                    t = iii - i1 + 1
                    stockdate(i1) = strwork(t)
                    price(i1) = price_new(t)
                    price_open(i1) = price_open_new(t)
                    price_high(i1) = price_high_new(t)
                    price_low(i1) = price_low_new(t)
                    vol2(i1) = vol2_new(t)
                    vol3(i1) = vol3_new(t)

                    datebeg_x = stockdate(i1)
                    i = datebeg_x.ToOADate() - datebeg.ToOADate()
                    stock(i).close = price(i1)
                    stock(i).high = price_high(i1)
                    stock(i).low = price_low(i1)
                    stock(i).open = price_open(i1)
                    stock(i).VOL = vol2(i1)
                    stock(i).AMOUNT = vol3(i1)
                Next

                ' As in Data_Initialize, the buy-sell K line is recomputed only outside automatic
                ' selection.
                zavenge_all()
                If Not 自动选股状态 Then

                    Select Case pic2_indexname
                        Case "买卖K线"
                            get_买卖K线()
                    End Select

                    Select Case pic3_indexname
                        Case "买卖K线"
                            get_买卖K线()
                    End Select

                End If

            End If


        End If
    End Sub

End Module
