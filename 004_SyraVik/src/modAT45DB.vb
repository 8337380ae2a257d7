Module modAT45DB

    Public Enum AT45
        ''' <summary> Чтение состояния </summary>
        _StatusRead = 0

        ''' <summary> Закрыть чтение/запись передача в буфер </summary>
        _Close = 1

        ''' <summary> Непрерывное чтение массива </summary>
        _ContinuousArray_ReadOpen = 2

        ''' <summary> Чтение страницы </summary>
        _MemPage_ReadOpen = 3

        ''' <summary> Чтение из буфера 1 </summary>
        _Buff1_ReadOpen = 4

        ''' <summary> Чтение из буфера 2 </summary>
        _Buff2_ReadOpen = 5

        ''' <summary> Запись в буфер 1 из страницы</summary>
        _MemPage_Buffer1_WriteOpen = 6

        ''' <summary> Запись в буфер 2 из страницы</summary>
        _MemPage_Buffer2_WriteOpen = 7

        ''' <summary> Запись в буфер 1 </summary>
        _Buff1_WriteOpen = 8

        ''' <summary> Запись в буфер 2 </summary>
        _Buff2_WriteOpen = 9

        ''' <summary> Потоковый ввод </summary>
        _DataStream_Input = 10

        ''' <summary> Потоковый вывод </summary>
        _DataStream_Output = 11

        ''' <summary> Программирование буфера 1 на страницу с очисткой</summary>
        _Buffer1_to_MemPage_w_Erase = &H83

        ''' <summary> Программирование буфера 2 на страницу с очисткой</summary>
        _Buffer2_to_MemPage_w_Erase = &H86

        ''' <summary> Программирование буфера 1 на страницу без очистки</summary>
        _Buffer1_to_MemPage_wo_Erase = &H88

        ''' <summary> Программирование буфера 2 на страницу без очистки</summary>
        _Buffer2_to_MemPage_wo_Erase = &H89

        ''' <summary> Очистка страницы </summary>
        _PageErase = &H81

        ''' <summary> Очистка блока </summary>
        _BlockErase = &H50

        ''' <summary> Передача из страницы на буфер 1 </summary>
        _MemPage_to_Buffer1_Transfer = &H53

        ''' <summary> Передача из страницы на буфер 2 </summary>
        _MemPage_to_Buffer2_Transfer = &H55

        ''' <summary> Сравнение страницы с буфером 1 </summary>
        _MemPage_to_Buffer1_Compare = &H60

        ''' <summary> Сравнение страницы с буфером 2 </summary>
        _MemPage_to_Buffer2_Compare = &H61

        ''' <summary> Автоматическая перезапись страницы(Записанная информация изменяемой памяти страницы, перезаписывается в ту-же страницу) через буфер 1</summary>
        _Auto_Page_Rewrite_th_Buffer1 = &H58

        ''' <summary> Автоматическая перезапись страницы(Записанная информация изменяемой памяти страницы, перезаписывается в ту-же страницу) через буфер 2</summary>
        _Auto_Page_Rewrite_th_Buffer2 = &H59

    End Enum


    ''' <summary>
    ''' Both default to 0 until at45_SelectChip assigns them.
    ''' </summary>
    Public at45_page_size As Long
    Public at45_chip_size As Long

    Public Sub AT45_PRG_FILE(_byte1 As Byte, _byte2 As Byte, _byte3 As Byte, _BinFile As String)

    End Sub
    ''' <summary>
    ''' Reads the density field (bits 3 to 5) of the chip's status byte and sets at45_chip_size in
    ''' bytes and at45_page_size. _status is ByVal, so masking it does not change the caller's byte.
    ''' </summary>
    Private Sub at45_SelectChip(_status As Byte)
        _status = _status And &H38

        ' Sizes are megabits divided by 8. Example: status &H9C And &H38 = &H18, giving 4 * 1024 *
        ' 1024 / 8 = 524288 bytes with 264-byte pages.
        Select Case _status
            Case &H8 'AT45DB011D
                ' "/" is floating division, but every result here is a whole number, so the Long
                ' assignment is exact.
                at45_chip_size = 1024 * 1024 / 8
                at45_page_size = 264

            Case &H10 'AT45DB021D
                at45_chip_size = 1024 * 1024 * 2 / 8
                at45_page_size = 264

            Case &H18
                at45_chip_size = 1024 * 1024 * 4 / 8
                at45_page_size = 264

            Case &H20
                at45_chip_size = 1024 * 1024 * 8 / 8
                at45_page_size = 264

            Case &H28
                at45_chip_size = 1024 * 1024 * 16 / 8
                at45_page_size = 528

            Case &H30
                at45_chip_size = 1024 * 1024 * 32 / 8
                at45_page_size = 528

            Case &H38
                at45_chip_size = 1024 * 1024 * 64 / 8
                at45_page_size = 1056

            ' Any other density clears both sizes, so 0 means an unrecognized chip. Check for it
            ' before dividing by the page size.
            Case Else
                at45_chip_size = 0
                at45_page_size = 0
        End Select

    End Sub

End Module
