using System.Runtime.InteropServices;
using System.ComponentModel;
using SyraVik.Workshop.BufferManagement;

namespace SyraVik.Workshop.BufferManagement
{
    /// <summary>
    /// Command codes are one byte, and the cmd property later in this file keeps only values below
    /// 9, so 0x0A and 0x0E never come from it.
    /// </summary>
    public enum enEthernetCmd : byte // 8 enum
    {
        /// <summary>
        /// CAN 472 || 4 UDP
        /// </summary>
        csCMD_None = 0x00,
        /// <summary>
        /// CAN 472 || 4 UDP
        /// </summary>
        csCMD_RSV = 0x09,
        csCMD_0xA = 0x0A, // CMD_Crt_Layer
        csCMD_0xE = 0x0E,
        /// <summary>
        /// csCMD_ACK has the same value 0x0E as csCMD_0xE, so a value of 0x0E converts to whichever
        /// name the enum lookup returns first.
        /// </summary>
        csCMD_ACK = 0x0E // CMD_ACK_KOMPAS_LOSS
    };
    /// <summary>
    /// CLL - следующие уровни логических объектов SyraVik
    /// </summary>
    public enum enSyraVikLogicLayer : byte
    {
        //0x0000
        SVC = 0x00, // id_can_snnd <<8
        SYS = 0x01,
        r02 = 0x02,
        r03 = 0x03,
        r04 = 0x04,
        r05 = 0x05,
        r06 = 0x06,
        r07 = 0x07,
        APP = 0x08,
        BOOT = 0x09,
        r0A = 0x0A,
        r0B = 0x0B,
        OBJ = 0x0C,
        FILE = 0x0D,
        GATE = 0x0E,
        INFO = 0x0F,
        //0xF100 <== 0xF101 look here
    }
    /// <summary>
    /// The members have no explicit values, so they are numbered from 0 in declaration order, and
    /// inserting one shifts every later member.
    /// </summary>
    public enum enObjType : byte
    {
        csStatus,
        //0x00
        csCross,
        //0x01
        csValue,
        //0x02
        csArray,
        //0x03 //AVM8
        csName,
        //0x04 //AVM8
        csModelL,
        //0x05 //AVM8
        csModelH //0x06 //AVM8
    }
    /// <summary>
    /// Размер 8 байт
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = size)]
    public struct stCMDLift11     // FLOOR READ
    {
        /// <summary>
        /// This equals the 8 bytes of AsLong, so the four ushort fields cover the whole struct with
        /// no gap.
        /// </summary>
        public const int size = 8;

        //  G11 Lift
        [FieldOffset(0)]
        public ulong AsLong;

        /// <summary>
        /// With 65536 counts per 2 metres, one count is about 0.03 mm, and the 16-bit value wraps
        /// after 2 metres of travel.
        /// </summary>
        [FieldOffset(0)]
        [Description("Абсолютное значение энкодера")]
        public ushort enc_position; // 65536 = 2метра
        [FieldOffset(2)]
        [Description("Количество импульсов энкодера на один этаж(симулятор)")]
        public ushort sim_imp_floor;
        [FieldOffset(4)]
        [Description("Количество импульсов в секунду на номинальной скорости (+20% = max)")]
        public ushort sim_imp_max;
        [FieldOffset(6)]
        [Description("Счеитчик по 100мс (1/10 сек.)")]
        public ushort number_of_hundreds;
    }
    /// <summary>
    /// Размер 16 байт
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = size)]
    public unsafe struct stPreview
    {
        /// <summary>
        /// The declared size is 16 while Data uses only the first 8 bytes, so the other 8 are
        /// padding.
        /// </summary>
        public const int size = 16;

        [FieldOffset(0)]
        public fixed byte Data[8];
    }
    /// <summary>
    /// Размер 8 байт
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = size)]
    public struct SyraVikData //SyraVik data version 2014.11.11
    {
        public const int size = 8;

        // 0x00
        [FieldOffset(0)]
        public byte addresse;

        // 0x01
        [FieldOffset(1)]
        public byte sender;

        // 0x02
        [FieldOffset(2)]
        public byte sender_status;

        // 0x03
        [FieldOffset(3)]
        public byte obj_event;

        // 0x04
        [FieldOffset(4)]
        public byte obj_type;

        // 0x05
        [FieldOffset(5)]
        public byte obj_index;

        // 0x06
        [FieldOffset(6)]
        public byte H;

        // 0x07
        [FieldOffset(7)]
        public byte L;

        /// <summary>
        /// This is only a cast, so a raw obj_type above 6 gives an enum value with no name.
        /// </summary>
        public enObjType objType
        {
            get => (enObjType)obj_type;
            set => obj_type = (byte)value;
        }
    }
    /// <summary>
    /// The layout Size is 16, but BinTime sits at offset 16 and ends at 24, while the constant size
    /// says 32, so these three values do not agree.
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = 16)]
    public unsafe struct stLogMsgPage
    {
        public const int size = 32;

        // time: No.2  (02/12/2010)  size=32

        [FieldOffset(0)]
        public ulong U64_NET_HEAD;

        /// <summary>
        /// pMsg, PacketData, info/id and the head/data fields all overlay the same bytes, so a
        /// write through one view changes every other view.
        /// </summary>
        [FieldOffset(8)]
        public ulong U64_NET_DATA;

        [FieldOffset(0)]
        public fixed byte pMsg[16];

        [FieldOffset(0)]
        public fixed byte pHead[8];

        [FieldOffset(8)]
        public fixed byte pData[8];

        [FieldOffset(0)]
        public stA0_gps A0_GPS;

        [FieldOffset(0)]
        public stA1_gps A1_GPS;

        [FieldOffset(0)]
        public stLogMsgTime ST_TIME;

        [FieldOffset(0)]
        public fixed byte PacketData[16];

        [FieldOffset(0)]
        public uint info;

        [FieldOffset(4)]
        public uint id;

        [FieldOffset(8)]
        public fixed byte data[8];

        [FieldOffset(8)]
        public SyraVikData asSyraVikData;

        [FieldOffset(8)]
        public stCMDLift11 AsAppLift11;

        [FieldOffset(16)]
        public long BinTime; // добавленное поле DateTime в тиках

        /// <summary>
        /// 0 стандартное CAN сообщение || 1 расширенное CAN сообщение
        /// </summary>
        public bool IsExtended => ((id >> 30) & 1) == 1;

        /// <summary>
        /// Возвращает значение CAN с учетом того, что id может содержать информацию о типе CAN
        /// </summary>
        public uint CAN => (info >> 16) & 3;

        /// <summary>
        /// получить значение id без учета в старшей части id
        /// </summary>
        public uint IdNative => id & 536870911;

        /// <summary>
        /// получить Id без учета в старшей части id
        /// </summary>
        public uint idSafe => id << 3;

        /// <summary>
        /// отдает какая активная ячейка системы сообщений о_O
        /// </summary>
        public byte id_can_snnd => (byte)(id >> 5);

        /// <summary>
        /// получить can_id путем битового сдвига влево на 3 скрывает наличие 29 бита
        /// </summary>
        public uint can_id => id << 3;

        /// <summary>
        /// получить id_can_id без старших бит
        /// </summary>
        public uint id_can_id => id & 0x1FFFFFFF;

        /// <summary>
        /// vobj = (id_can_snnd(sender cell <<8) (data.sender)
        /// </summary>
        public ushort vobj => (ushort)((id_can_snnd << 8) | data_sender);

        /// <summary>
        /// возвращает число определяющее слой логического объекта SyraVik
        /// </summary>
        public enSyraVikLogicLayer SyraVikLogicLayer
        {
            // This counts leading zero bits of idSafe, giving 15 minus that count, and it stops at
            // -1. For example, if the top bit of idSafe is already set, the result is 15 (INFO).
            // If all 16 top bits are clear, the result is -1, which casts to 255.
            get
            {
                var bits = idSafe;
                int i;
                for (i = 15; i >= 0; i--)
                {
                    if ((bits & 0x80000000) != 0) break;
                    bits <<= 1;
                }
                // A result of -1 becomes 255 through the byte cast, and IsBroadcast then treats it
                // as non-broadcast.
                return (enSyraVikLogicLayer)(byte)i;
            }
        }

        /// <summary>
        /// интерпритация id от 0 до 9 как broadcast, остальные id - P2P message (peer to peer)
        /// </summary>
        public bool IsBroadcast => (byte)SyraVikLogicLayer <= 9;

        /// <summary>
        /// отдает какая активная ячейка системы сообщений о_O
        /// </summary>
        public byte id_can_tnnd => (byte)(id >> 13);

        /// <summary>
        /// получить номер сообщения в первой части info
        /// </summary>
        public uint info_msg_id => (info >> 8) & 255;//0xFF;

        /// <summary>
        /// статус сообщения в SyraVik слоях
        /// </summary>
        public byte id_layer_mes => (byte)((id >> 21) & 255);//0xFF);

        /// <summary>
        /// статус сообщения в SyraVik слоях
        /// </summary>
        public int id_layer_mesw
        {
            get
            {
                // The signed cast means a set bit 31 shifts in ones, but the 0xFFFF mask removes
                // them.
                return (((int)id) >> 13) & 0xFFFF;
            }
        }

        /// <summary>
        /// для одноадресных id у сообщений
        /// </summary>
        public byte data_addressee
        {
            get
            {
                // A fixed buffer inside a struct must be pinned before a pointer can be taken to
                // it, which is why each accessor uses fixed.
                unsafe
                {
                    fixed (byte* ptr = data)
                    {
                        return *(ptr + 0);
                    }
                }
            }
        }

        /// <summary>
        /// отправитель получить поле data.sender
        /// </summary>
        public byte data_sender
        {
            get
            {
                unsafe
                {
                    fixed (byte* ptr = data)
                    {
                        return *(ptr + 1);
                    }
                }
            }
        }

        /// <summary>
        /// так называемый DLC
        /// </summary>
        public int info_dlc => (int)(info >> 28) & 31; //31

        /// <summary>
        /// отдает true если сообщение является СЕРВЕРОМ
        /// </summary>
        public bool id_direction => (id >> 29 & 1) != 0;

        /// <summary>
        /// максимальный размер сообщения 8
        /// </summary>
        public byte Len => (byte)((info >> 28) & 15);

        /// <summary>
        /// команда, определяемая по значению Len
        /// </summary>
        public enEthernetCmd cmd => (enEthernetCmd)(Len < 9 ? Len : 0);

        /// <summary>
        /// There is no bounds check, so i must be in 0..7, or the read goes past data into BinTime
        /// or beyond the struct.
        /// </summary>
        public unsafe byte GetData(int i)
        {
            byte result = 0;
            fixed (byte* ptr = data)
            {
                result = ptr[i];
            }
            return result;
        }
    }
}
