' Builds command frames for a device and decodes the frames it sends back, using one CRC-checked
' layout for both directions: start byte, total length, command code, data, CRC high byte, CRC low
' byte, ETX. Each sendCmd_ method assembles its payload and passes it through packCmd to pack.
' pack computes the CRC with newCRC16_init, newCRC16 and newCRC16_get and leaves the finished
' frame in txPacket for the caller to transmit. Incoming frames go to parsePacket, which checks
' framing and CRC the same way and copies the decoded values into the public fields under RECEIVE.
' The constructor builds the CRC table, and both directions share the running CRC register, so one
' instance must build or parse only one frame at a time. simulateRcvPacket produces reply frames
' for two commands in the layout parsePacket accepts.
Option Explicit On
Imports System.IO
Public Class ClsCreom_XL4_protocol

    ''' <summary>
    ''' Values that deviceStatus can hold. parsePacket takes it from the first data byte of a reply
    ''' to command 10.
    ''' </summary>
    Public Const ST_BUSY_BOOTSTRAP As Int32 = 0
    Public Const ST_READY As Int32 = 1
    Public Const ST_FAULT As Int32 = 2
    Public Const ST_COUNTING As Int32 = 3
    Public Const ST_COUNTING_WITH_STOP_BAGS As Int32 = 4
    Public Const ST_STOP_BAG_FULL As Int32 = 5
    Public Const ST_STOP_WAIT_FOR_CONTINUE_OR_RESET As Int32 = 6
    Public Const ST_STOP_BAG_FULL_WAIT_FOR_CONTINUE_OR_RESET As Int32 = 7
    Public Const ST_BUSY_ACQUISITION As Int32 = 8
    Public Const ST_BUSY_CUSTOMER As Int32 = 9

    ''' <summary>
    ''' These share the numbers 2 to 4 with the status codes above, so they carry this meaning only
    ''' when read from whichHoleStop, the third data byte of a status reply.
    ''' </summary>
    Public Const ST_STOP_HOLE_1_EURO As Int32 = 2
    Public Const ST_STOP_HOLE_50_CENT As Int32 = 3
    Public Const ST_STOP_HOLE_2_EURO As Int32 = 4

    ''' <summary>
    ''' Values of deviceFault, the second data byte of a status reply. For anything other than
    ''' ST_FAULT_NONE, parsePacket sets lastError to "fault" plus the number but still returns True.
    ''' </summary>
    Public Const ST_FAULT_NONE As Int32 = 0
    Public Const ST_FAULT_DISCRIMINATOR As Int32 = 1
    Public Const ST_FAULT_24V_POWER As Int32 = 2
    Public Const ST_FAULT_5V_POWER As Int32 = 3
    Public Const ST_FAULT_3_3V_POWER As Int32 = 4
    Public Const ST_FAULT_ENCODER As Int32 = 5
    Public Const ST_FAULT_JAM As Int32 = 6
    Public Const ST_FAULT_BUSY As Int32 = 7

    ''' <summary>
    ''' First data byte of every reply except the status reply, stored in deviceAck. parsePacket
    ''' decodes totals and dates only when it equals ACK_OK.
    ''' </summary>
    Public Const ACK_OK As Int32 = 0
    Public Const ACK_KO_WRONG_MACHINE_STATE As Int32 = 1
    Public Const ACK_KO_INITIALIZING As Int32 = 2
    Public Const ACK_KO_BUSY As Int32 = 3

    ''' <summary>
    ''' Bag selectors for sendCmd_TotalNumberOfCoins and sendCmd_TotalNumberOfCoinsWithDate, which
    ''' send them unchanged as the single data byte. Indexes 1 to 7 also follow the order in which
    ''' parsePacket reads the seven 4-byte totals into coin_0_05 through banknotes.
    ''' </summary>
    Public Const BAG_TOTAL As Int32 = 0
    Public Const BAG_0_05_EURO As Int32 = 1
    Public Const BAG_0_10_EURO As Int32 = 2
    Public Const BAG_0_20_EURO As Int32 = 3
    Public Const BAG_0_50_EURO As Int32 = 4
    Public Const BAG_1_00_EURO As Int32 = 5
    Public Const BAG_2_00_EURO As Int32 = 6
    Public Const BAG_TOTAL_BANKNOTES As Int32 = 7

    ''' <summary>
    ''' These numbers repeat BAG_0_10_EURO to BAG_0_50_EURO (2 to 4), so a value reads as a hole
    ''' only through the field or argument it comes from.
    ''' </summary>
    Public Const BAG_HOLE_1_00_EURO As Int32 = 2
    Public Const BAG_HOLE_0_50_EURO As Int32 = 3
    Public Const BAG_HOLE_2_00_EURO As Int32 = 4

    ''' <summary>
    ''' Result of the last sendCmd_ call: a complete frame ready to transmit. Every call replaces
    ''' it, so it must be read before the next command is built.
    ''' </summary>
    Public txPacket() As Byte   'pacchetto per invio
    ''' <summary>
    ''' Emptied at the start of packCmd and parsePacket. Only parsePacket fills it, with a message
    ''' plus, for framing and CRC failures, the frame as bytesToHex text.
    ''' </summary>
    Public lastError As String  'ultimo errore

    ''' <summary>
    ''' Start byte of outgoing command frames. Replies start with PKT_ACK instead, and parsePacket
    ''' checks that byte at index 0.
    ''' </summary>
    Private Const PKT_STX As Int32 = 2
    ''' <summary>
    ''' Last byte of every frame. pack writes it and parsePacket expects it at index lng - 1.
    ''' </summary>
    Private Const PKT_ETX As Int32 = 3
    Private Const PKT_ACK As Int32 = 6
    Private Const POLINOMIAL_CRC As Int32 = 263

    ''' <summary>
    ''' Command byte placed third in each frame. Replies carry the same code in the same position,
    ''' and parsePacket chooses its decoding from it.
    ''' </summary>
    Public Const CMD_STATUS_COMMAND_REQUEST As Int32 = 10
    Public Const CMD_START_COUNTING As Int32 = 11
    Public Const CMD_START_WITH_BAGS_COUNTING As Int32 = 12
    Public Const CMD_STOP_COUNTING As Int32 = 13
    Public Const CMD_TEST_PROCEDURE As Int32 = 14
    Public Const CMD_RESET_DEVICE As Int32 = 15
    Public Const CMD_TOTAL_NUMBER_OF_COINS_REQUEST As Int32 = 16
    Public Const CMD_TOTAL_NUMBER_OF_COINS_WITH_DATE_REQUEST As Int32 = 17
    Public Const CMD_READ_TOTAL_FROM_MEMORY As Int32 = 48
    Public Const CMD_CLEAR_TOTAL_FROM_MEMORY As Int32 = 49
    Public Const CMD_PRINT As Int32 = 53
    Public Const CMD_GET_CURRENT_DATE_TIME As Int32 = 64
    Public Const CMD_SET_CURRENT_DATE_TIME As Int32 = 65
    Public Const CMD_CALIBRATION_COINS As Int32 = 80
    Public Const CMD_PROGRAM_COINS_FOR_BAG As Int32 = 96
    Public Const CMD_PROGRAM_BANKNOTES As Int32 = 97

    'BEGIN CRC ------------------------------------------------------>
    Private Const CHECK_CRC_HIGH_BYTE_ON_RECEIVE As Boolean = False

    ''' <summary>
    ''' Running CRC register shared by pack and parsePacket. Each resets it with newCRC16_init, so
    ''' building and parsing on the same instance must not overlap, for example from two threads.
    ''' </summary>
    Private computedCRC16 As Int64
    ''' <summary>
    ''' Lookup table indexed by a byte value from 0 to 255. It is declared with 257 slots;
    ''' setupCRCTable fills indexes 0 to 255 and the last slot stays 0.
    ''' </summary>
    Private tcrc(256) As Int64
    ''' <summary>
    ''' Fill cursor used only by setupCRCTable. It ends at 256 after the final increment.
    ''' </summary>
    Private tcrccnt As Int32

    ''' <summary>
    ''' Builds the table once per instance. pack and parsePacket read it through newCRC16, so it
    ''' must be filled before any command is built or reply parsed.
    ''' </summary>
    Public Sub New()
        setupCRCTable()
    End Sub


    ''' <summary>
    ''' Fills tcrc in index order: each pair of lines increments tcrccnt and then stores, so the
    ''' first store lands at 0 and the 256th at 255. Entries must keep this exact order, because
    ''' newCRC16 looks them up by position.
    ''' </summary>
    Private Sub setupCRCTable()

        ' CRC-16 (IBM), tabella per polinomio riflesso A001

        tcrccnt = -1

        tcrccnt += 1
        tcrc(tcrccnt) = 0 'Dec("0000", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 49345 ' Dec("C0C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 49537 'Dec("C181", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 320 'Dec("0140", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 49921 'Dec("C301", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 960 'Dec("03C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 640 'Dec("0280", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 49729 'Dec("C241", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 50689 'Dec("C601", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 1728 'Dec("06C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 1920 'Dec("0780", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 51009 'Dec("C741", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 1280 'Dec("0500", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 50625 'Dec("C5C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 50305 'Dec("C481", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 1088 'Dec("0440", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 52225 'Dec("CC01", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 3264 'Dec("0CC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 3456 'Dec("0D80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 52545 'Dec("CD41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 3840 'Dec("0F00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 53185 'Dec("CFC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 52865 'Dec("CE81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 3648 'Dec("0E40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 2560 'Dec("0A00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 51905 'Dec("CAC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 52097 'Dec("CB81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 2880 'Dec("0B40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 51457 'Dec("C901", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 2496 'Dec("09C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 2176 'Dec("0880", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 51265 'Dec("C841", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 55297 'Dec("D801", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 6336 'Dec("18C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 6528 'Dec("1980", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 55617 'Dec("D941", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 6912 'Dec("1B00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 56257 'Dec("DBC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 55937 'Dec("DA81", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 6720 'Dec("1A40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 7680 'Dec("1E00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 57025 'Dec("DEC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 57217 'Dec("DF81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 8000 'Dec("1F40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 56577 'Dec("DD01", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 7616 'Dec("1DC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 7296 'Dec("1C80", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 56385 'Dec("DC41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 5120 'Dec("1400", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 54465 'Dec("D4C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 54657 'Dec("D581", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 5440 'Dec("1540", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 55041 'Dec("D701", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 6080 'Dec("17C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 5760 'Dec("1680", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 54849 'Dec("D641", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 53761 'Dec("D201", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 4800 'Dec("12C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 4992 'Dec("1380", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 54081 'Dec("D341", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 4352 'Dec("1100", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 53697 'Dec("D1C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 53377 'Dec("D081", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 4160 'Dec("1040", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 61441 'Dec("F001", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 12480 'Dec("30C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 12672 'Dec("3180", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 61761 'Dec("F141", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 13056 'Dec("3300", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 62401 'Dec("F3C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 62081 'Dec("F281", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 12864 'Dec("3240", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 13824 'Dec("3600", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 63169 'Dec("F6C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 63361 'Dec("F781", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 14144 'Dec("3740", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 62721 'Dec("F501", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 13760 'Dec("35C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 13440 'Dec("3480", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 62529 'Dec("F441", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 15360 'Dec("3C00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 64705 'Dec("FCC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 64897 'Dec("FD81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 15680 'Dec("3D40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 65281 'Dec("FF01", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 16320 'Dec("3FC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 16000 'Dec("3E80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 65089 'Dec("FE41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 64001 'Dec("FA01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 15040 'Dec("3AC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 15232 'Dec("3B80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 64321 'Dec("FB41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 14592 'Dec("3900", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 63937 'Dec("F9C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 63617 'Dec("F881", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 14400 'Dec("3840", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 10240 'Dec("2800", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 59585 'Dec("E8C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 59777 'Dec("E981", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 10560 'Dec("2940", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 60161 'Dec("EB01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 11200 'Dec("2BC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 10880 'Dec("2A80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 59969 'Dec("EA41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 60929 'Dec("EE01", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 11968 'Dec("2EC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 12160 'Dec("2F80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 61249 'Dec("EF41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 11520 'Dec("2D00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 60865 'Dec("EDC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 60545 'Dec("EC81", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 11328 'Dec("2C40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 58369 'Dec("E401", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 9408  'Dec("24C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 9600  'Dec("2580", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 58689  'Dec("E541", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 9984  'Dec("2700", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 59329  'Dec("E7C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 59009  'Dec("E681", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 9792  'Dec("2640", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 8704  'Dec("2200", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 58049  'Dec("E2C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 58241  'Dec("E381", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 9024  'Dec("2340", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 57601  'Dec("E101", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 8640  'Dec("21C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 8320  'Dec("2080", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 57409  'Dec("E041", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 40961  'Dec("A001", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 24768  'Dec("60C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 24960  'Dec("6180", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 41281  'Dec("A141", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 25344  'Dec("6300", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 41921  'Dec("A3C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 41601  'Dec("A281", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 25152  'Dec("6240", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 26112  'Dec("6600", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 42689  'Dec("A6C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 42881  'Dec("A781", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 26432  'Dec("6740", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 42241  'Dec("A501", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 26048  'Dec("65C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 25728  'Dec("6480", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 42049  'Dec("A441", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 27648  'Dec("6C00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 44225  'Dec("ACC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 44417  'Dec("AD81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 27968  'Dec("6D40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 44801  'Dec("AF01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 28608  'Dec("6FC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 28288  'Dec("6E80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 44609  'Dec("AE41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 43521  'Dec("AA01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 27328  'Dec("6AC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 27520  'Dec("6B80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 43841  'Dec("AB41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 26880  'Dec("6900", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 43457  'Dec("A9C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 43137  'Dec("A881", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 26688  'Dec("6840", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 30720  'Dec("7800", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 47297  'Dec("B8C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 47489  'Dec("B981", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 31040  'Dec("7940", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 47873  'Dec("BB01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 31680  'Dec("7BC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 31360  'Dec("7A80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 47681  'Dec("BA41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 48641  'Dec("BE01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 32448  'Dec("7EC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 32640  'Dec("7F80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 48961  'Dec("BF41", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 32000  'Dec("7D00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 48577  'Dec("BDC1", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 48257  'Dec("BC81", 16) 
        tcrccnt += 1
        tcrc(tcrccnt) = 31808  'Dec("7C40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 46081  'Dec("B401", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 29888  'Dec("74C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 30080  'Dec("7580", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 46401  'Dec("B541", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 30464  'Dec("7700", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 47041  'Dec("B7C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 46721  'Dec("B681", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 30272  'Dec("7640", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 29184  'Dec("7200", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 45761  'Dec("B2C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 45953  'Dec("B381", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 29504  'Dec("7340", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 45313  'Dec("B101", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 29120  'Dec("71C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 28800  'Dec("7080", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 45121  'Dec("B041", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 20480  'Dec("5000", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 37057  'Dec("90C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 37249  'Dec("9181", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 20800  'Dec("5140", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 37633  'Dec("9301", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 21440  'Dec("53C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 21120  'Dec("5280", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 37441  'Dec("9241", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 38401  'Dec("9601", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 22208  'Dec("56C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 22400  'Dec("5780", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 38721  'Dec("9741", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 21760  'Dec("5500", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 38337  'Dec("95C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 38017  'Dec("9481", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 21568  'Dec("5440", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 39937  'Dec("9C01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 23744  'Dec("5CC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 23936  'Dec("5D80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 40257  'Dec("9D41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 24320  'Dec("5F00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 40897  'Dec("9FC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 40577  'Dec("9E81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 24128  'Dec("5E40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 23040  'Dec("5A00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 39617  'Dec("9AC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 39809  'Dec("9B81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 23360  'Dec("5B40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 39169  'Dec("9901", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 22976  'Dec("59C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 22656  'Dec("5880", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 38977  'Dec("9841", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 34817  'Dec("8801", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 18624  'Dec("48C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 18816  'Dec("4980", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 35137  'Dec("8941", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 19200  'Dec("4B00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 35777  'Dec("8BC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 35457  'Dec("8A81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 19008  'Dec("4A40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 19968  'Dec("4E00", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 36545  'Dec("8EC1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 36737  'Dec("8F81", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 20288  'Dec("4F40", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 36097  'Dec("8D01", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 19904  'Dec("4DC0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 19584  'Dec("4C80", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 35905  'Dec("8C41", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 17408  'Dec("4400", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 33985  'Dec("84C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 34177  'Dec("8581", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 17728  'Dec("4540", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 34561  'Dec("8701", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 18368  'Dec("47C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 18048  'Dec("4680", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 34369  'Dec("8641", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 33281  'Dec("8201", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 17088  'Dec("42C0", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 17280  'Dec("4380", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 33601  'Dec("8341", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 16640  'Dec("4100", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 33217  'Dec("81C1", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 32897  'Dec("8081", 16)
        tcrccnt += 1
        tcrc(tcrccnt) = 16448  'Dec("4040", 16)
        ' This final increment stores nothing, so tcrccnt ends at 256.
        tcrccnt += 1

    End Sub


    ''' <summary>
    ''' Starts every CRC run at 65535, all 16 bits set. pack and parsePacket call it before feeding
    ''' bytes; otherwise the result of the previous run would carry into the new one.
    ''' </summary>
    Public Sub newCRC16_init()
        Me.computedCRC16 = 65535 'Dec("FFFF",16) 
    End Sub


    ''' <summary>
    ''' Folds one byte into computedCRC16: the low register byte XOR the input picks a table entry,
    ''' and the register shifted down 8 bits is XORed with that entry. Example: from 65535 with
    ''' input 255, nuova = (255 Xor 65535) And 255 = 0, the shifted register is 255, and tcrc(0) is
    ''' 0, so the register becomes 255.
    ''' </summary>
    Public Sub newCRC16(ByVal by As Byte)
        Dim nuova As Byte = by
        nuova = CType((by Xor Me.computedCRC16) And 255, Byte)
        ' Int floors the division, so this is a right shift by 8; And 255 keeps only the old high
        ' byte.
        Me.computedCRC16 = CType(Int(Me.computedCRC16 / 256), Int64) And 255
        Me.computedCRC16 = CType(Me.computedCRC16 Xor tcrc(CType(nuova, Integer)), Int64)
        ' Keeps the register within 0 to 65535, which pack relies on when splitting it into
        ' exactly two bytes.
        Me.computedCRC16 = Me.computedCRC16 And 65535 'tutto
    End Sub

    ''' <summary>
    ''' Returns the register as Object. pack and parsePacket convert it with CType to Int32, which
    ''' holds any 16-bit value.
    ''' </summary>
    Public Function newCRC16_get()
        Return Me.computedCRC16
    End Function
    'END CRC -------------------------------------------------------------------------------------->

    Private Function pack(ByVal cmd As Int32, ByVal dataBytes() As Byte, ByVal start As Byte) As Byte()
        ' Lays out start, lng, cmd, data, CRC high, CRC low and ETX, so the frame has data length
        ' + 6 bytes and lng equals the whole frame length. Example:
        ' sendCmd_StartWithBagsCounting(True) has one data byte 0, giving the 7 bytes 02 07 0C 00
        ' crcH crcL 03.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim i As Int32, tmp As Int32
        Dim crcH, crcL As Byte
        Dim lng As Byte


        lng = CType(6 + dataBytes.Length, Byte) 'Len = STX + Len + cmd + dati + 2 byte crc + ETX
        Me.newCRC16_init()
        ' The CRC covers length, command and data only; the start byte and ETX are left out. This
        ' matches the range 1 to lng - 4 that parsePacket recomputes, so both sides agree
        ' whichever start byte is used.
        Me.newCRC16(lng)
        Me.newCRC16(CType(cmd, Byte))
        If dataBytes.Length > 0 Then
            For i = 0 To dataBytes.Length - 1 Step 1
                Me.newCRC16(dataBytes(i))
            Next
        End If
        tmp = CType(Me.newCRC16_get(), Int32)
        ' Splits the 16-bit CRC into two bytes. Example: 4660 / 256 = 18.2, floored to 18 for the
        ' high byte, and 4660 And 255 = 52 for the low byte.
        crcH = CType(Int(tmp / 256), Int32) And 255
        crcL = CType(tmp And 255, Byte)

        'da qui è chiaro che se la lunghezza è un byte non possiamo
        'superare i 255 byte nel pacchetto

        ms.WriteByte(start)
        ms.WriteByte(lng)
        ms.WriteByte(CType(cmd, Byte))
        If dataBytes.Length > 0 Then ms.Write(dataBytes, 0, dataBytes.Length)
        ' The high byte goes before the low byte; parsePacket finds them at lng - 3 and lng - 2.
        ms.WriteByte(crcH)
        ms.WriteByte(crcL)
        ms.WriteByte(PKT_ETX)
        ms.Flush()
        '----------------------
        Dim array(CType(ms.Length - 1, Int32)) As Byte
        ' GetBuffer returns the stream's internal buffer, which can be longer than what was
        ' written. Copying only ms.Length bytes gives an array sized exactly to the frame.
        Buffer.BlockCopy(ms.GetBuffer(), 0, array, 0, CType(ms.Length, Int32))
        ms.Close()
        '----------------------

        Return array

    End Function

    ''' <summary>
    ''' Wraps pack with the outgoing start byte and stores the frame in txPacket. It returns True
    ''' whenever pack returns; an exception raised inside pack reaches the caller, because nothing
    ''' here catches it.
    ''' </summary>
    Private Function packCmd(ByVal cmd As Int32, ByVal dataBytes() As Byte) As Boolean
        Dim ok As Boolean = False
        ' Clearing lastError here keeps an earlier parse error from being read as belonging to
        ' this command.
        Me.lastError = ""
        Me.txPacket = pack(cmd, dataBytes, PKT_STX)
        ok = True

        Return ok
    End Function

    Private Function CRC16(ByVal oldCRC As Int32, ByVal value As Byte) As Int32
        Dim i As Int32
        i = 1
        Do
            oldCRC = (oldCRC * 2) Or (CType(CType(value And 128, Int32) / 128, Int32) And 255)
            value = (value And 127) * 2
            If (oldCRC And 256) = 256 Then oldCRC = oldCRC Xor POLINOMIAL_CRC
            i += 1
        Loop Until i > 8

        CRC16 = oldCRC

    End Function

    ''' <summary>
    ''' Formats bytes for error messages: "L:" and the byte count, then two upper-case hex digits
    ''' per byte with no separator. For example, {2, 6, 10} gives "L:3 -&gt; 02060A".
    ''' </summary>
    Public Function bytesToHex(ByVal bytes() As Byte) As String

        Dim i As Int32
        Dim s As String

        s = "L:" + bytes.Length.ToString + " -> "
        For i = 0 To bytes.Length - 1 Step 1
            ' Prefixing "0" and keeping the right two characters pads single-digit values, so 10
            ' becomes "0A" rather than "A".
            s += Right("0" & Hex(bytes(i)), 2)
        Next

        bytesToHex = s

    End Function

    'copia da sua istanza
    Public Function simulateRcvPacket(ByVal cmd As Byte) As Byte()
        ' Builds reply frames through pack with PKT_ACK as the start byte, so the CRC and layout
        ' match what parsePacket checks.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim data() As Byte
        Dim b() As Byte

        Select Case cmd
            ' Status reply with data 1, 0, 64, 0. parsePacket reads deviceStatus 1 (ST_READY),
            ' deviceFault 0 (ST_FAULT_NONE) and whichHoleStop 64, the value of
            ' CMD_GET_CURRENT_DATE_TIME, and does not read the fourth byte. The frame is 10 bytes
            ' long.
            Case CMD_STATUS_COMMAND_REQUEST
                ms.WriteByte(CType(&H1, Byte))
                ms.WriteByte(CType(&H0, Byte))
                ms.WriteByte(CType(CMD_GET_CURRENT_DATE_TIME, Byte))
                ms.WriteByte(CType(&H0, Byte))
                ms.Flush()
                ReDim data(CType(ms.Length - 1, Int32))
                Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
                ms.Close()
                Return Me.pack(cmd, data, PKT_ACK)
            ' A single data byte 0, which parsePacket stores as deviceAck (ACK_OK). Command 11 has
            ' no further fields, so parsing ends there.
            Case CMD_START_COUNTING
                ms.WriteByte(CType(&H0, Byte))
                ms.Flush()
                ReDim b(CType(ms.Length - 1, Int32))
                Buffer.BlockCopy(ms.GetBuffer(), 0, b, 0, CType(ms.Length, Int32))
                ms.Close()
                Return Me.pack(cmd, b, PKT_ACK)
        End Select

    End Function


    ''' <summary>
    ''' Every sendCmd_ method follows one pattern: write the payload bytes into a MemoryStream, copy
    ''' exactly ms.Length bytes into data, then hand data to packCmd, which leaves the frame in
    ''' txPacket.
    ''' </summary>
    Public Function sendCmd_StatusCommandRequest() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ' With nothing written, ms.Length is 0 and ReDim data(-1) yields an empty array. The frame
        ' is then the 6-byte minimum: STX, 6, 10, CRC high, CRC low, ETX.
        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_STATUS_COMMAND_REQUEST, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload, 6-byte frame with command 11. parsePacket decodes only deviceAck from its
    ''' reply, because 11 is not among the commands it decodes further.
    ''' </summary>
    Public Function sendCmd_StartCounting() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_START_COUNTING, data)

        Return ok
    End Function

    ''' <summary>
    ''' Sends one data byte, 0 when resetLastBagCount is True and 1 when it is False, which gives a
    ''' 7-byte frame.
    ''' </summary>
    Public Function sendCmd_StartWithBagsCounting(ByVal resetLastBagCount As Boolean) As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        If resetLastBagCount = True Then
            ms.WriteByte(CType(&H0, Byte))
        Else
            ms.WriteByte(CType(&H1, Byte))
        End If

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_START_WITH_BAGS_COUNTING, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload, 6-byte frame with command 13. Only deviceAck is taken from the reply.
    ''' </summary>
    Public Function sendCmd_StopCounting() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_STOP_COUNTING, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload, 6-byte frame with command 14. Only deviceAck is taken from the reply.
    ''' </summary>
    Public Function sendCmd_TestProcedure() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_TEST_PROCEDURE, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload with command 15. The first byte of the reply lands in deviceAck, and nothing
    ''' else is decoded.
    ''' </summary>
    Public Function sendCmd_ResetDevice() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_RESET_DEVICE, data)

        Return ok
    End Function

    ''' <summary>
    ''' whichBag is sent unchecked as the only data byte; the BAG_ constants list its values. A
    ''' reply with ACK_OK fills all seven totals, not only the one selected.
    ''' </summary>
    Public Function sendCmd_TotalNumberOfCoins(ByVal whichBag As Byte) As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ms.WriteByte(whichBag)

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_TOTAL_NUMBER_OF_COINS_REQUEST, data)

        Return ok
    End Function

    ''' <summary>
    ''' Same payload as sendCmd_TotalNumberOfCoins, with command 17. On reply, parsePacket also
    ''' reads a date into coinDate after the 28 bytes of totals.
    ''' </summary>
    Public Function sendCmd_TotalNumberOfCoinsWithDate(ByVal whichBag As Byte) As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ms.WriteByte(whichBag)

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_TOTAL_NUMBER_OF_COINS_WITH_DATE_REQUEST, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload. parsePacket decodes the reply to command 48 exactly like command 16: totals
    ''' only, no date.
    ''' </summary>
    Public Function sendCmd_ReadTotalFromMemory() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_READ_TOTAL_FROM_MEMORY, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload. parsePacket decodes nothing beyond deviceAck for command 49.
    ''' </summary>
    Public Function sendCmd_ClearTotalFromMemory() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_CLEAR_TOTAL_FROM_MEMORY, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload, 6-byte frame with command 53.
    ''' </summary>
    Public Function sendCmd_Print() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_PRINT, data)

        Return ok
    End Function

    ''' <summary>
    ''' Empty payload. A reply with ACK_OK carries day, month, year high, year low, hour and minute
    ''' at data bytes 1 to 6, and parsePacket puts them into coinDate.
    ''' </summary>
    Public Function sendCmd_GetCurrentDateTime() As Boolean
        Dim ok As Boolean = False
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_GET_CURRENT_DATE_TIME, data)

        Return ok
    End Function

    ''' <summary>
    ''' Payload is bag, then numberOfCoins as two bytes, high first; only the low 16 bits of
    ''' numberOfCoins are sent.
    ''' </summary>
    Public Function sendCmd_ProgramCoinsForBag(ByVal bag As Byte, ByVal numberOfCoins As Int32) As Boolean
        Dim ok As Boolean = False
        Dim msh As Byte
        Dim lsb As Byte
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ' Example: numberOfCoins 1000 gives msh = floor(1000 / 256) = 3 and lsb = 1000 And 255 =
        ' 232, and 3 × 256 + 232 restores 1000.
        msh = CType(CType(Int(numberOfCoins / 256), Int64) And 255, Byte)
        lsb = CType(numberOfCoins And 255, Byte)

        ms.WriteByte(bag)
        ms.WriteByte(msh) 'solo per motivi di chiarezza
        ms.WriteByte(lsb)

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_PROGRAM_COINS_FOR_BAG, data)

        Return ok
    End Function

    ''' <summary>
    ''' Sends euroValue as four bytes, high first. The And 255 on each keeps only the low 32 bits.
    ''' </summary>
    Public Function sendCmd_ProgramBanknotes(ByVal euroValue As Int64) As Boolean
        Dim ok As Boolean = False
        Dim msh As Byte
        Dim lsb As Byte
        Dim h As Byte
        Dim l As Byte
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        ' Each line divides by a power of 256, floors, and keeps one byte. Example: 100000 gives
        ' 0, 1, 134, 160, because 100000 = 1 × 65536 + 134 × 256 + 160.
        msh = CType(CType(Int(euroValue / 256 ^ 3), Int64) And 255, Byte)
        lsb = CType(CType(Int(euroValue / 256 ^ 2), Int64) And 255, Byte)
        h = CType(CType(Int(euroValue / 256 ^ 1), Int64) And 255, Byte)
        l = CType(CType(Int(euroValue / 256 ^ 0), Int64) And 255, Byte)

        ms.WriteByte(msh) 'solo per motivi di chiarezza
        ms.WriteByte(lsb)
        ms.WriteByte(h)
        ms.WriteByte(l)

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_PROGRAM_BANKNOTES, data)

        Return ok
    End Function

    ''' <summary>
    ''' Six-byte payload: day, month, the year split high then low, hour, minute. Seconds are not
    ''' sent, and parsePacket reads the same layout back with seconds set to 0.
    ''' </summary>
    Public Function sendCmd_SetCurrentDateTime(ByVal currentDateTime As DateTime) As Boolean
        Dim ok As Boolean = False
        Dim msh As Byte
        Dim lsb As Byte
        Dim data() As Byte
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

        lsb = CType(currentDateTime.Day, Byte)
        ms.WriteByte(lsb)
        lsb = CType(currentDateTime.Month, Byte)
        ms.WriteByte(lsb)
        ' Flooring Year / 256 gives the high byte and Year And 255 gives the low byte; 256 × high
        ' + low restores the year on the parsing side.
        msh = CType(Int(currentDateTime.Year / 256), Byte) And 255
        lsb = CType(currentDateTime.Year And 255, Byte)
        ms.WriteByte(msh)
        ms.WriteByte(lsb)
        lsb = CType(currentDateTime.Hour, Byte)
        ms.WriteByte(lsb)
        lsb = CType(currentDateTime.Minute, Byte)
        ms.WriteByte(lsb)

        ReDim data(CType(ms.Length - 1, Int32))
        Buffer.BlockCopy(ms.GetBuffer(), 0, data, 0, CType(ms.Length, Int32))
        ms.Close()
        ok = Me.packCmd(CMD_SET_CURRENT_DATE_TIME, data)

        Return ok
    End Function


    'RECEIVE  ------------------------------------------------------------------------------------------>
    Public deviceStatus As Byte   'question 10 medesima risposta di 6
    ''' <summary>
    ''' Third data byte of a status reply, stored as received.
    ''' </summary>
    Public whichHoleStop As Byte
    Public deviceFault As Byte 'question 10 medesima risposta di 6
    ''' <summary>
    ''' Set from the first data byte of every non-status reply. When it is not ACK_OK, the coin,
    ''' banknote and date fields keep their earlier values.
    ''' </summary>
    Public deviceAck As Byte 'Response 6 / answer
    ''' <summary>
    ''' Totals from replies 16, 17 and 48 that carry ACK_OK. Otherwise they keep their last values,
    ''' so a refused or failed request leaves older numbers in place.
    ''' </summary>
    Public coin_2_00 As Int64
    Public coin_1_00 As Int64
    Public coin_0_50 As Int64
    Public coin_0_20 As Int64
    Public coin_0_10 As Int64
    Public coin_0_05 As Int64
    Public banknotes As Int64
    ''' <summary>
    ''' Set from replies 17 and 64; the seconds are set to 0.
    ''' </summary>
    Public coinDate As DateTime

    ''' <summary>
    ''' Reads one reply frame, laid out as pack builds it with PKT_ACK as start byte (see
    ''' simulateRcvPacket): start, length, command, data, CRC high, CRC low, ETX. The CRC is computed
    ''' as in pack; only its low byte is compared unless CHECK_CRC_HIGH_BYTE_ON_RECEIVE is True. The
    ''' data fills the RECEIVE fields: the status reply (10) gives deviceStatus, deviceFault and
    ''' whichHoleStop; every other reply starts with deviceAck. When deviceAck is 0, the totals (16,
    ''' 17, 48) follow as seven 4-byte values, high byte first, in the order of the BAG_ constants
    ''' (0.05 to 2.00 euro, then banknotes), and a date (17, 64) follows as day, month, year high,
    ''' year low, hour, minute, as sendCmd_SetCurrentDateTime sends it. Returns False, with
    ''' lastError set, for a frame that is short, badly framed or fails the CRC.
    ''' </summary>
    Public Function parsePacket(ByVal rxPacket() As Byte) As Boolean
        Dim i As Int32, lng As Int32, tmp As Int32, pos As Int32
        Dim data() As Byte

        Me.lastError = ""
        Try
            ' Index 1 is read before any length check, so a frame shorter than 2 bytes throws and
            ' ends in the Catch with "pacchetto incompleto".
            lng = rxPacket(1)
            ' lng is the full frame length, so extra bytes beyond it are ignored. An lng below 6
            ' cannot hold start, length, command, two CRC bytes and ETX.
            If rxPacket(0) <> PKT_ACK Or lng < 6 Or rxPacket.Length < lng Then
                Me.lastError = "pacchetto non valido: " & Me.bytesToHex(rxPacket)
                Return False
            End If
            If rxPacket(lng - 1) <> PKT_ETX Then
                Me.lastError = "pacchetto senza ETX: " & Me.bytesToHex(rxPacket)
                Return False
            End If
            Me.newCRC16_init()
            ' Feeds the same bytes pack fed into the CRC: indexes 1 to lng - 4 are length, command
            ' and data. For a 6-byte frame that is only indexes 1 and 2.
            For i = 1 To lng - 4 Step 1
                Me.newCRC16(rxPacket(i))
            Next
            tmp = CType(Me.newCRC16_get(), Int32)
            ' Or does not short-circuit, so both sides are evaluated, but the high-byte test can
            ' only succeed while the constant is True.
            If rxPacket(lng - 2) <> (tmp And 255) Or (CHECK_CRC_HIGH_BYTE_ON_RECEIVE And rxPacket(lng - 3) <> (CType(Int(tmp / 256), Int32) And 255)) Then
                Me.lastError = "CRC errato: " & Me.bytesToHex(rxPacket)
                Return False
            End If

            ' data gets the lng - 6 bytes between the command and the CRC. For lng = 6 it is
            ' empty, so the data(0) read below throws and a 6-byte reply returns False through the
            ' Catch.
            ReDim data(lng - 7)
            Buffer.BlockCopy(rxPacket, 3, data, 0, lng - 6)
            ' A status reply carries no acknowledgement byte, and it needs at least 3 data bytes,
            ' which means an lng of 9 or more.
            If rxPacket(2) = CMD_STATUS_COMMAND_REQUEST Then
                Me.deviceStatus = data(0)
                Me.deviceFault = data(1)
                Me.whichHoleStop = data(2)
                ' A fault still returns True, so callers must check lastError or deviceFault as
                ' well as the result.
                If Me.deviceFault <> ST_FAULT_NONE Then Me.lastError = "fault " & Me.deviceFault
                Return True
            End If

            Me.deviceAck = data(0)
            ' A refusal counts as a successful parse: the call returns True with the reason in
            ' deviceAck, and no other field changes.
            If Me.deviceAck <> ACK_OK Then Return True
            pos = 1
            Select Case rxPacket(2)
                ' Totals occupy data bytes 1 to 28, four per value, so these replies need an lng
                ' of at least 35. A shorter reply throws in bytesToValue and returns False, after
                ' the earlier totals may already have been stored.
                Case CMD_TOTAL_NUMBER_OF_COINS_REQUEST, CMD_TOTAL_NUMBER_OF_COINS_WITH_DATE_REQUEST, CMD_READ_TOTAL_FROM_MEMORY
                    Me.coin_0_05 = Me.bytesToValue(data, 1)
                    Me.coin_0_10 = Me.bytesToValue(data, 5)
                    Me.coin_0_20 = Me.bytesToValue(data, 9)
                    Me.coin_0_50 = Me.bytesToValue(data, 13)
                    Me.coin_1_00 = Me.bytesToValue(data, 17)
                    Me.coin_2_00 = Me.bytesToValue(data, 21)
                    Me.banknotes = Me.bytesToValue(data, 25)
                    ' For command 17 the date starts right after the totals. For command 64, pos
                    ' stays 1, just after the acknowledgement byte.
                    pos = 29
            End Select
            If rxPacket(2) = CMD_TOTAL_NUMBER_OF_COINS_WITH_DATE_REQUEST Or rxPacket(2) = CMD_GET_CURRENT_DATE_TIME Then
                ' The year is built as high × 256 + low, and the seconds are fixed at 0. An
                ' out-of-range day, month, hour or minute makes the DateTime constructor throw;
                ' the Catch turns that into False, while any totals set above remain.
                Me.coinDate = New DateTime(data(pos + 2) * 256 + data(pos + 3), data(pos + 1), data(pos), data(pos + 4), data(pos + 5), 0)
            End If
            Return True
        Catch ex As Exception
            ' Any index or conversion error ends here, so a truncated or malformed frame reports
            ' the exception message and returns False instead of propagating.
            Me.lastError = "pacchetto incompleto: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Four bytes from start, high byte first, as one value.
    ''' </summary>
    Private Function bytesToValue(ByVal data() As Byte, ByVal start As Int32) As Int64
        Dim i As Int32
        Dim v As Int64 = 0
        For i = start To start + 3 Step 1
            ' Shifts the running value up one byte and adds the next. Example: 0, 1, 134, 160
            ' gives ((0 × 256 + 1) × 256 + 134) × 256 + 160 = 100000. Int64 holds any four bytes
            ' without overflow, and a start within 3 of the end of data throws.
            v = v * 256 + data(i)
        Next
        Return v
    End Function

End Class
