''' <summary>
''' Emulates 8-bit register operations on module-level Byte fields to compute the serial hash. All
''' calls share these fields and the hash array, so two hash runs must not overlap.
''' </summary>
Module modMCS51

'***********************************************************
'**                    TEST_MCS51
'*   Перевод серийного номера модуля MCS51 в ASCII-строку
'*   хеш-код и заголовк защиты
'*   Проверка иденнтификации
'*   
'*   для модуля серии MCS51 (совместимы)
'*     в таком порядке подбора ключа защиты 
'***********************************************************
Private A, B, C As Byte
Private R0, R1, R2, R3, R4, SP As Byte
Private DPTR As Long
Private LongByte As Long

Private hash() As Byte
Private dig() As Byte

''' <summary>
''' Each member name spells its own value in binary, numbered implicitly from 0, so b00000101 = 5.
''' Inserting or removing a member shifts every later value.
''' </summary>
Public Enum BIN As Integer
    b00000000           '0
    b00000001           '1
    b00000010
    b00000011
    b00000100
    b00000101
    b00000110
    b00000111
    b00001000
    b00001001
    b00001010
    b00001011
    b00001100
    b00001101
    b00001110
    b00001111
    b00010000           '16
    b00010001           '17
    b00010010
    b00010011
    b00010100
    b00010101
    b00010110
    b00010111
    b00011000
    b00011001
    b00011010
    b00011011
    b00011100
    b00011101
    b00011110
    b00011111
    b00100000           '32
    b00100001           '33
    b00100010
    b00100011
    b00100100
    b00100101
    b00100110
    b00100111
    b00101000
    b00101001
    b00101010
    b00101011
    b00101100
    b00101101
    b00101110
    b00101111
    b00110000           '48
    b00110001           '49
    b00110010
    b00110011
    b00110100
    b00110101
    b00110110
    b00110111
    b00111000
    b00111001
    b00111010
    b00111011
    b00111100
    b00111101
    b00111110
    b00111111
    b01000000           '64
    b01000001           '65
    b01000010
    b01000011
    b01000100
    b01000101
    b01000110
    b01000111
    b01001000
    b01001001
    b01001010
    b01001011
    b01001100
    b01001101
    b01001110
    b01001111
    b01010000           '80
    b01010001           '81
    b01010010
    b01010011
    b01010100
    b01010101
    b01010110
    b01010111
    b01011000
    b01011001
    b01011010
    b01011011
    b01011100
    b01011101
    b01011110
    b01011111
    b01100000           '96
    b01100001           '97
    b01100010
    b01100011
    b01100100
    b01100101
    b01100110
    b01100111
    b01101000
    b01101001
    b01101010
    b01101011
    b01101100
    b01101101
    b01101110
    b01101111
    b01110000           '112
    b01110001           '113
    b01110010
    b01110011
    b01110100
    b01110101
    b01110110
    b01110111
    b01111000
    b01111001
    b01111010
    b01111011
    b01111100
    b01111101
    b01111110
    b01111111
    b10000000           '128
    b10000001           '129
    b10000010
    b10000011
    b10000100
    b10000101
    b10000110
    b10000111
    b10001000
    b10001001
    b10001010
    b10001011
    b10001100
    b10001101
    b10001110
    b10001111
    b10010000           '144
    b10010001           '145
    b10010010
    b10010011
    b10010100
    b10010101
    b10010110
    b10010111
    b10011000
    b10011001
    b10011010
    b10011011
    b10011100
    b10011101
    b10011110
    b10011111
    b10100000           '160
    b10100001           '161
    b10100010
    b10100011
    b10100100
    b10100101
    b10100110
    b10100111
    b10101000
    b10101001
    b10101010
    b10101011
    b10101100
    b10101101
    b10101110
    b10101111
    b10110000           '176
    b10110001           '177
    b10110010
    b10110011
    b10110100
    b10110101
    b10110110
    b10110111
    b10111000
    b10111001
    b10111010
    b10111011
    b10111100
    b10111101
    b10111110
    b10111111
    b11000000           '192
    b11000001           '193
    b11000010
    b11000011
    b11000100
    b11000101
    b11000110
    b11000111
    b11001000
    b11001001
    b11001010
    b11001011
    b11001100
    b11001101
    b11001110
    b11001111
    b11010000           '208
    b11010001           '209
    b11010010
    b11010011
    b11010100
    b11010101
    b11010110
    b11010111
    b11011000
    b11011001
    b11011010
    b11011011
    b11011100
    b11011101
    b11011110
    b11011111
    b11100000           '224
    b11100001           '225
    b11100010
    b11100011
    b11100100
    b11100101
    b11100110
    b11100111
    b11101000
    b11101001
    b11101010
    b11101011
    b11101100
    b11101101
    b11101110
    b11101111
    b11110000           '240
    b11110001           '241
    b11110010
    b11110011
    b11110100
    b11110101
    b11110110
    b11110111
    b11111000
    b11111001
    b11111010
    b11111011
    b11111100
    b11111101
    b11111110
    b11111111           '255
End Enum


''' <summary>
''' Keeps bits 0 to 7, so &amp;H1234 gives &amp;H34; HByte keeps bits 8 to 15, so &amp;H1234 gives
''' &amp;H12. A Long argument is narrowed to Integer first.
''' </summary>
Public Function Lbyte(ByVal InpLong As Integer) As Byte
    Return InpLong And &HFF
End Function
Public Function HByte(ByVal InpLong As Integer) As Byte
    Return (InpLong >> 8) And &HFF
End Function
''' <summary>
''' Inverse of HByte and Lbyte: (&amp;H12, &amp;H34) gives &amp;H1234.
''' </summary>
Public Function valUInt16(ByVal _hbyte As Byte, ByVal _lbyte As Byte) As UInt16
    valUInt16 = _hbyte
    valUInt16 <<= 8
    valUInt16 += _lbyte
End Function
''' <summary>
''' Always two uppercase digits, so 10 gives "0A". intHEX pads to at least four digits and gives
''' eight for negatives, so -1 gives "FFFFFFFF".
''' </summary>
Public Function byteHEX(ByVal _hbyte As Byte) As String
    Return _hbyte.ToString("X2")
End Function
Public Function intHEX(ByVal _int As Integer) As String
    Return _int.ToString("X4")
End Function
'=================================================================
'***********************************************************
'**                    TEST_MCS51
'*   Перевод серийного номера модуля MCS51 в ASCII-строку
'*   хеш-овд и заголовк защиты
'*   Проверка иденнтификации
'*   
'*   для модуля серии MCS51 (совместимы)
'*     в таком порядке подбора ключа защиты 
'***********************************************************
Friend Sub Test_MCS51(ByVal sInpDigit As String)
    ' The digit setup fills slots 1 to 6 of dig and hash.
    ReDim hash(6)
    ReDim dig(6)

    '-------------------------------------------------------
    ' serial digit
    If Len(sInpDigit) < 6 Then sInpDigit = "000000" + sInpDigit
    ' With the zero padding above, the input ends up as exactly its last six characters: "123"
    ' becomes "000123", and "1234567" becomes "234567".
    sInpDigit = Right(sInpDigit, 6)

    For R0 = 1 To 6
        hash(R0) = 0
        ' Val of a non-digit character yields 0, so letters count as zero digits.
        dig(R0) = Val(Mid(sInpDigit, R0, 1))
    Next

    '-------------------------------------------------------
    DPTR = 0
    MOV(SP, &H20)   ' SFR register SP
    ' B starts as &H20 Xor 1 = &H21.
    MOV(B, 1)
    MOV(A, SP)
    XRL(A, B)
    MOV(B, A)
    ' R2 counts the outer passes from 85 (&H55). The loop exits once DJNZ brings it to zero, so
    ' the routine always makes 85 passes.
    MOV(R2, &H55)   ' done triple

    Do
        MOV(R1, 7)
        Do
            MOV(R0, 7)
            MOV(A, hash(R1))
            MOV(R3, A)
            Do
                ' Each step swaps the nibbles of R2, adds the digit, complements, mixes in B,
                ' swaps again and adds into hash(R1). Every step wraps at 256.
                MOV(A, R2)
                SWAP(A)
                ADD(A, dig(R0))
                CPL(A)
                XRL(A, B)
                SWAP(A)
                ADD(A, hash(R1))
                MOV(hash(R1), A)
                INC(A)
                XRL(A, R3)
                MOV(B, A)
                XRL(A, B)
                MOV(B, A)
                DJNZ(R0)
            Loop Until R0 = 0
            DJNZ(R1)
        Loop Until R1 = 0

        DJNZ(R2)
        If R2 = 0 Then
            MOV(R0, &H55)
            CJNE(R0, &H55)
            If R0 = &H55 Then Exit Do
        End If
    Loop
End Sub


Friend Sub CJNE(ByRef byte1 As Byte, ByVal byte2 As Byte)
    C = CByte(byte1 - byte2)
End Sub

''' <summary>
''' Unlike DEC, this does not wrap. With default overflow checking, 0 - 1 on a Byte throws, so
''' callers stop at zero before calling again.
''' </summary>
Friend Sub DJNZ(ByRef byte1 As Byte)
    byte1 -= 1
End Sub

Friend Sub MUL(ByRef byte1 As Byte, ByRef byte2 As Byte)
    LongByte = byte1
    LongByte = LongByte * byte2
    A = Lbyte(LongByte)
    B = Lbyte((LongByte - byte1) / 256)
End Sub

Friend Sub MOV(ByRef byte1 As Byte, ByVal byte2 As Byte)
    byte1 = byte2
End Sub
''' <summary>
''' Bitwise complement kept to two hex digits: &amp;H0F gives &amp;HF0.
''' </summary>
Friend Sub CPL(ByRef byte1 As Byte)
    byte1 = Val("&H" + Right(Hex(Not byte1), 2))
End Sub
Friend Sub XRL(ByRef byte1 As Byte, ByVal byte2 As Byte)
    byte1 = byte1 Xor byte2
End Sub

''' <summary>
''' DEC, INC and ADD wrap modulo 256 like 8-bit registers: 0 - 1 gives &amp;HFF, and &amp;HFF + 1
''' gives 0.
''' </summary>
Friend Sub DEC(ByRef byte1 As Byte)
    LongByte = byte1
    LongByte -= 1
    byte1 = Lbyte(LongByte)
End Sub
Friend Sub INC(ByRef byte1 As Byte)
    LongByte = byte1
    LongByte += 1
    byte1 = Lbyte(LongByte)
End Sub
Friend Sub ADD(ByRef byte1 As Byte, ByVal byte2 As Byte)
    LongByte = byte1
    LongByte += byte2
    byte1 = Lbyte(LongByte)
End Sub

''' <summary>
''' Exchanges the two nibbles. The leading "0" keeps single-digit values two digits wide, so
''' &amp;H05 becomes &amp;H50 and &amp;H3A becomes &amp;HA3.
''' </summary>
Friend Sub SWAP(ByRef byte1 As Byte)
    Dim hexStr As String
    hexStr = Right("0" + Hex(byte1), 2)
    byte1 = Val("&H" + Mid(hexStr, 2, 1) + Mid(hexStr, 1, 1))
End Sub


End Module
