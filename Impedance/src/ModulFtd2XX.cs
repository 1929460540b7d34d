/*
 * Wraps the FTD2XX.DLL driver library through P/Invoke declarations and keeps the state of one
 * open device in public static fields that every caller shares. Linkdevice_FT245 counts the
 * attached devices, reads each one's description by index, and opens the first one that matches.
 * It then sets the line to 115200 baud, 8N1, and stores the handle in FT_Handle. fReceiveUSBBuffer
 * drains the receive queue of that handle, so it only works after a successful open. Both methods
 * record each library result in ftstatus.
 */
using System;
using System.Text;
using System.Threading;

namespace Impedance
{
    public class ModulFtd2XX
    {
        /// <summary>
        /// The FT_OPEN_BY_* values tell FT_OpenEx what its first argument holds. They are also
        /// combined with FT_LIST_BY_INDEX when listing, so that FT_ListDevices returns that kind of
        /// string for one device.
        /// </summary>
        public const int FT_OPEN_BY_SERIAL_NUMBER = 1;
        public const int FT_OPEN_BY_DESCRIPTION = 2;
        public const int FT_OPEN_BY_LOCATION = 4;
        /// <summary>
        /// 2147483648 is bit 31 (0x80000000), which is beyond int's range, so this constant is uint
        /// and FT_GetNumberOfDevices takes its flags as UInt32 to accept it. FT_LIST_BY_INDEX and
        /// FT_LIST_ALL are bits 30 and 29.
        /// </summary>
        public const uint FT_LIST_NUMBER_ONLY = 2147483648;
        public const int FT_LIST_BY_INDEX = 1073741824;
        public const int FT_LIST_ALL = 536870912;
        /// <summary>
        /// Event mask bits in the form taken by the Mask argument of FT_SetEventNotification.
        /// </summary>
        public const int FT_EVENT_RXCHAR = 1;
        public const int FT_EVENT_MODEM_STATUS = 2;

        const int FT_In_Buffer_Size = 1048576;
        const int FT_In_Buffer_Index = 1048575;
        const int FT_Out_Buffer_Size = 65536;
        const int FT_Out_Buffer_Index = 65535;


        /// <summary>
        /// Status of the most recent library call made by the methods below. Each call overwrites
        /// it, so read it straight after the call of interest.
        /// </summary>
        public static ModuleEnums.FT_STATUS ftstatus;
        /// <summary>
        /// Cleared by fReceiveUSBBuffer when a queue query or a read fails; nothing in this class
        /// sets it to true.
        /// </summary>
        public static bool bLinkDevice = false;
        public static int FT_Device_Count;
        public static string FT_Serial_Number;
        public static string FT_Description;
        /// <summary>
        /// Handle returned by FT_OpenByDescription and passed to every later call. It stays 0 until
        /// Linkdevice_FT245 opens a device and is not reset after FT_Close.
        /// </summary>
        public static int FT_Handle;
        public static string FT_Type;
        public static string FT_VID_PID;
        public static int FT_Current_Baud;
        public static byte FT_Current_DataBits;
        public static byte FT_Current_StopBits;
        public static byte FT_Current_Parity;
        public static int FT_Current_FlowControl;
        public static byte FT_Current_XOn_Char;
        public static byte FT_Current_XOff_Char;
        public static int FT_ModemStatus;
        public static int FT_RxQ_Bytes;
        public static int FT_TxQ_Bytes;
        public static int FT_EventStatus;
        public static bool FT_Event_On = false;
        public static bool FT_Error_On = false;
        public static byte FT_Event_Value;
        public static byte FT_Error_Value;
        public static byte FT_Latency;
        public static FT_PROGRAM_DATA FT_EEPROM_DataBuffer;
        public static string FT_EEPROM_Manufacturer;
        public static string FT_EEPROM_ManufacturerID;
        public static string FT_EEPROM_Description;
        public static string FT_EEPROM_SerialNumber;
        public static int FT_UA_Size;

        /// <summary>
        /// Struct fields are marshaled sequentially by default, so the order and size of these
        /// fields make up the layout handed to native code; reordering or resizing them changes
        /// that layout.
        /// </summary>
        public struct FT_PROGRAM_DATA
        {
            public int Signature1;
            public int Signature2;
            public int Version;
            public short VendorID;
            public short ProductID;
            public int Manufacturer;
            public int ManufacturerID;
            public int Description;
            public int SerialNumber;
            public short MaxPower;
            public short PnP;
            public short SelfPowered;
            public short RemoteWakeup;
            public byte Rev4;        // non-zero if Type FT232B or
            public byte IsoIn;       // FT245B
            public byte IsoOut;
            public byte PullDownEnable;
            public byte SerNumEnable;
            public byte USBVersionEnable;
            public short USBVersion;
            public byte Rev5;        // non-zero if Type FT2232C
            public byte IsoInA;
            public byte IsoInB;
            public byte IsoOutA;
            public byte IsoOutB;
            public byte PullDownEnable5;
            public byte SerNumEnable5;
            public byte USBVersionEnable5;
            public short USBVersion5;
            public byte AIsHighCurrent;
            public byte BIsHighCurrent;
            public byte IFAIsFifo;
            public byte IFAIsFifoTar;
            public byte IFAIsFastSer;
            public byte AIsVCP;
            public byte IFBIsFifo;
            public byte IFBIsFifoTar;
            public byte IFBIsFastSer;
            public byte BIsVCP;
        }


        /// <summary>
        /// The two FT_ListDevices overloads differ only in how the first two arguments are passed;
        /// the Flags value decides how the library interprets them.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_ListDevices(ref int pArg1, int pArg2, int Flags);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_ListDevices(int pArg1, byte[] pArg2, int Flags);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Open(int deviceNumber, ref int pHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_OpenEx(byte[] pArg1, int Flags, ref int pHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Close(int pHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Read(int ftHandle, string lpBuffer, int nBufferSize, ref int lpBytesReturned);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Write(int ftHandle, byte[] lpBuffer, int nBufferSize, ref int lpBytesWritten);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Read(int ftHandle, byte[] lpBuffer, int nBufferSize, ref int lpBytesReturned);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Write(int ftHandle, string lpBuffer, int nBufferSize, ref int lpBytesWritten);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetBaudRate(int ftHandle, int BaudRate);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetDataCharacteristics(int ftHandle, ModuleEnums.FT_BITS WordLength, ModuleEnums.FT_STOP StopBits, ModuleEnums.FT_PARITY Parity);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetFlowControl(int ftHandle, ModuleEnums.FT_FLOW FlowControl, byte XonChar, byte XoffChar);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_ResetDevice(int ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetDtr(int ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_ClrDtr(int ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetRts(int ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_ClrRts(int ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_GetModemStatus(int ftHandle, ref long pModemStatus);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetChars(int ftHandle, byte EventChar, byte EventCharEnabled, byte ErrorChar, byte ErrorCharEnabled);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_Purge(int ftHandle, int Mask);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetTimeouts(int ftHandle, int ReadTimeout, int WriteTimeout);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_GetQueueStatus(int ftHandle, ref int dwRxBytes);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetEventNotification(int ftHandle, int Mask, long Param);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_GetEventStatus(int ftHandle, ref int dwEventsDWord);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_GetStatus(int ftHandle, ref int dwRxBytes, ref int dwTxBytes, ref int dwEventDWord);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetBreakOn(int ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_SetBreakOff(int ftHandle);


        /// <summary>
        /// Alias of FT_ListDevices used with FT_LIST_NUMBER_ONLY, where the library writes the
        /// device count into lngNumberOfDevices.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL", EntryPoint = "FT_ListDevices")]
        public static extern ModuleEnums.FT_STATUS FT_GetNumberOfDevices(ref int lngNumberOfDevices, string pvArg2, UInt32 lngFlags);

        /// <summary>
        /// Alias of FT_ListDevices used with FT_LIST_BY_INDEX plus an FT_OPEN_BY_* flag. The
        /// library writes that string for device lngDeviceIndex into the StringBuilder, and the
        /// builder's capacity sets the size of the marshaled buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL", EntryPoint = "FT_ListDevices")]
        public static extern ModuleEnums.FT_STATUS FT_GetDeviceString(int lngDeviceIndex, System.Text.StringBuilder lpszDeviceString, int lngFlags);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL")]
        public static extern ModuleEnums.FT_STATUS FT_GetDeviceInfo(int lngHandle, // FTD2XX handle
                                    ref int lngFT_Type,            // Pointer to the FT_Device variable
                                    ref int lngID,               // Pointer to the ID
     string pucSerialNumber,      // Pointer to the SerialNumber
    string pucDescription,       // Pointer to the Description
 ref byte pvDummy             // Spare - not used

 );

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL", EntryPoint = "FT_Open")]
        public static extern ModuleEnums.FT_STATUS FT_OpenByIndex(int intDeviceNumber, ref int lngHandle);

        /// <summary>
        /// Both FT_OpenEx aliases marshal the string as an ANSI null-terminated string, the
        /// DllImport default. lngFlags must be the FT_OPEN_BY_* value that matches the kind of
        /// string passed.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL", EntryPoint = "FT_OpenEx")]
        public static extern ModuleEnums.FT_STATUS FT_OpenBySerialNumber(string SerialNumber, int lngFlags, ref int lngHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.DLL", EntryPoint = "FT_OpenEx")]
        public static extern ModuleEnums.FT_STATUS FT_OpenByDescription(string Description, int lngFlags, ref int lngHandle);



        static string Space(int num)
        {
            string str = "";
            for (int i = 0; i < num - 1; i++)
            {
                str += " ";
            }
            return str;
        }
        static IntPtr mallocIntptr(string strData)
        {
            IntPtr ptr;
            byte[] tmpByte = Encoding.Default.GetBytes(strData);
            ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tmpByte.Length + 1);
            byte[] nullByteData = new byte[tmpByte.Length + 1];
            System.Runtime.InteropServices.Marshal.Copy(nullByteData, 0, ptr, nullByteData.Length);
            System.Runtime.InteropServices.Marshal.Copy(tmpByte, 0, ptr, tmpByte.Length);
            return ptr;
        }
        /// <summary>
        /// List index of the device Linkdevice_FT245 opened. It is -1 until an open succeeds and is
        /// not reset afterwards.
        /// </summary>
        public static int FT_CurrentDevice_index = -1;

        /// <summary>
        /// Opens the first listed device whose description equals desName exactly, using
        /// case-sensitive string ==, and sets it to 115200 baud, 8 data bits, 1 stop bit and no
        /// parity. Returns false if counting fails, no description matches, the matching device
        /// will not open, or any exception is thrown, for instance when FTD2XX.DLL cannot be
        /// loaded.
        /// </summary>
        public static bool Linkdevice_FT245(string desName)
        {
            try
            {
                // Room for 64 characters of each device description, reused on every pass of the
                // loop.
                StringBuilder ptrDescription = new StringBuilder(64);
                int DesSize = 0;
               
                // With FT_LIST_NUMBER_ONLY the count lands in DesSize. If it is 0 the loop below
                // never runs and the method returns false.
                ftstatus = FT_GetNumberOfDevices(ref DesSize, " ", ModulFtd2XX.FT_LIST_NUMBER_ONLY);
                if (ftstatus != ModuleEnums.FT_STATUS.FT_OK)
                {
                    return false;
                }
               
                for (int i = 0; i <= DesSize - 1; i++)
                {
                    // 0x40000000 | 2 = 0x40000002, which asks for the description of device i by
                    // index.
                    int l = ModulFtd2XX.FT_LIST_BY_INDEX | ModulFtd2XX.FT_OPEN_BY_DESCRIPTION;

                    ftstatus = FT_GetDeviceString(i, ptrDescription, l);

                    // On these two statuses the current FT_Handle is closed and the status forced
                    // to FT_DEVICE_NOT_OPENED. The FT_OK test below then fails and the loop moves
                    // on to the next index.
                    if (ftstatus == ModuleEnums.FT_STATUS.FT_DEVICE_NOT_OPENED || ftstatus == ModuleEnums.FT_STATUS.FT_INVALID_HANDLE)
                    {
                        FT_Close(ModulFtd2XX.FT_Handle);
                        ftstatus = ModuleEnums.FT_STATUS.FT_DEVICE_NOT_OPENED;
                    }

                    if (ftstatus == ModuleEnums.FT_STATUS.FT_OK)
                    {
                        // Stored in the shared field even when it does not match, so after a
                        // failed search it holds the last description read.
                        FT_Description = ptrDescription.ToString();


                        // Only the first match is tried. If its open fails, the method returns
                        // false instead of looking at later devices with the same description.
                        if (FT_Description == desName)
                        {

                            ftstatus = FT_OpenByDescription(FT_Description, ModulFtd2XX.FT_OPEN_BY_DESCRIPTION, ref FT_Handle);

                            // The line settings are applied only once the open has reported
                            // FT_OK, so they go to the newly opened handle.
                            if (ftstatus == ModuleEnums.FT_STATUS.FT_OK)
                            {
                                // The return codes of these two setup calls are not checked, so
                                // true means only that the open succeeded.
                                FT_SetBaudRate(FT_Handle, 115200);
                                FT_SetDataCharacteristics(FT_Handle, ModuleEnums.FT_BITS.FT_BITS_8, ModuleEnums.FT_STOP.FT_STOP_BITS_1, ModuleEnums.FT_PARITY.FT_PARITY_NONE);
                                FT_CurrentDevice_index = (int)i;
                                return true;
                            }
                            return false;
                        }
                    }

                }
                return false;
            }
            catch
            {
                return false;
            }
            finally
            {
            }
        }

        public static byte[] FT_UA_Data = new byte[0];
        /// <summary>
        /// Reads whatever is waiting in the receive queue of FT_Handle into a new array assigned to
        /// lpBuffer and puts the byte count in lpBytesReturned. Returns true only when the read
        /// reports FT_OK. An empty queue returns false and leaves both arguments untouched.
        /// Linkdevice_FT245 must have opened the device first.
        /// </summary>
        public static bool fReceiveUSBBuffer(ref byte[] lpBuffer, ref int lpBytesReturned)
        {
            try
            {
                int queStatus = 0;

                // queStatus receives the number of bytes waiting in the receive queue.
                ftstatus = ModulFtd2XX.FT_GetQueueStatus(ModulFtd2XX.FT_Handle, ref queStatus);

                if (ftstatus == ModuleEnums.FT_STATUS.FT_OK)
                {
                    if (queStatus > 0)
                    {
                        // The pause lets more bytes arrive, but the array and the read size use
                        // the count taken before it, so bytes that arrive during the pause stay
                        // queued for the next call. Example: the queue reports 12 bytes and 5 more
                        // arrive during the sleep; 12 are read and 5 remain.
                        System.Threading.Thread.Sleep(10);
                        lpBuffer = new byte[queStatus];
                        // Callers should go by lpBytesReturned rather than the array length, since
                        // only that many leading bytes of lpBuffer are filled by this read.
                        ftstatus = ModulFtd2XX.FT_Read(ModulFtd2XX.FT_Handle, lpBuffer, queStatus, ref lpBytesReturned);
                        if (ftstatus == ModuleEnums.FT_STATUS.FT_OK)
                        {
                            return true;
                        }
                        else
                        {
                            // A failed read marks the link as down. The handle is closed only for
                            // FT_DEVICE_NOT_OPENED, and ftstatus then holds the result of the
                            // close rather than the read error.
                            bLinkDevice = false;
                            if (ftstatus == ModuleEnums.FT_STATUS.FT_DEVICE_NOT_OPENED)
                            {
                                ftstatus = ModulFtd2XX.FT_Close(FT_Handle);
                            }
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    // A failed queue query is handled the same way as a failed read: the link flag
                    // is cleared and the handle is closed only for FT_DEVICE_NOT_OPENED.
                    bLinkDevice = false;
                    if (ftstatus == ModuleEnums.FT_STATUS.FT_DEVICE_NOT_OPENED)
                    {
                        ftstatus = ModulFtd2XX.FT_Close(FT_Handle);
                    }
                    return false;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// 0x80000000 | 0x40000000 | 0x20000000 = 0xE0000000, which covers all three FT_LIST_*
        /// bits. The int constants convert implicitly to uint, so the result stays uint.
        /// </summary>
        public const uint FT_LIST_MASK = (FT_LIST_NUMBER_ONLY | FT_LIST_BY_INDEX | FT_LIST_ALL);

        public static byte[] FT_In_Buffer = new byte[1048575];
        public static byte[] FT_Out_Buffer = new byte[65535];

        public static int hard_index = -1;
    }
}
