Imports System.Threading
Imports System.Net.Sockets

''' <summary>
''' Per-connection state: the receive buffer with its parse offsets, the transmit queue, and the
''' status values per port.
''' </summary>
Friend Class sockCAN
    Friend socket As Net.Sockets.Socket = Nothing
    Friend rx_arr(11520) As Byte
    Friend rx_id As Integer = 0
    Friend rx_rest As Integer = 0
    Friend rx_avaible As Integer = 0

    ''' <summary>
    ''' 46080 bytes, 2880 records of 16 bytes.
    ''' </summary>
    Friend tx_arr(46079) As Byte
    Friend tx_in As Integer = 0
    Friend tx_out As Integer = 0
    Friend tx_timer As Threading.Timer
    Friend mcu_busy As Integer

    ''' <summary>
    ''' Indexed by port 1..4.
    ''' </summary>
    Friend mess_balance(4) As Integer
    Friend mess_lost(4) As Integer
    Friend rx_mbx_free(4) As Byte
    Friend tx_mbx_free(4) As Byte
    Friend rx_err_count(4) As Byte
    Friend tx_err_count(4) As Byte

    Friend can_status(4) As Byte
End Class
