using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;

namespace Seldevio.FTDI232
{
	/// <summary>
	/// Driver for interfacing to FTDI FT232 and FT245 series chips.
	/// </summary>
	public class FTDI232Driver
	{
		
		private const uint FT_LIST_NUMBER_ONLY	=	0x80000000;
		private const uint FT_LIST_BY_INDEX		=	0x40000000;
		private const uint FT_LIST_ALL			=	0x20000000;
		
		private const uint FT_OPEN_BY_SERIAL_NUMBER	= 	0x00000001;
		private const uint FT_OPEN_BY_DESCRIPTION	=	0x00000002;
		
		/// <summary>
		/// These flow control values match the FLOWCONTROL enum. SetFlowControl passes the enum
		/// value straight through.
		/// </summary>
		private const ushort FT_FLOW_NONE			=	0x0000; 
		private const ushort FT_FLOW_RTS_CTS		=	0x0100; 
		private const ushort FT_FLOW_DTR_DSR		=	0x0200; 
		private const ushort FT_FLOW_XON_XOFF		=	0x0400;
		
		private const byte FT_PURGE_RX				=	0x01; 
		private const byte FT_PURGE_TX				=	0x02; 
		
		private const uint FT_IN_BYTES				=	0x01;
		private const uint FT_OUT_BYTES				=	0x02;

        public delegate void BytesAvailableHandler(object sender, uint numBytes);
        public delegate void BytesOverflowHandler(object sender);

        /// <summary>
        /// Read Bytes Available Event.
        /// </summary>
        public event BytesAvailableHandler adviseBytesAvailable
        {
            // Synchronized locks the instance, so adding or removing handlers is serialized. The
            // read thread reads the delegate fields without that lock.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                bytesAvailable += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                bytesAvailable -= value;
            }
        }

        /// <summary>
        /// Read Buffer Overflow Event
        /// </summary>
        public event BytesOverflowHandler adviseBytesOverflow
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                bytesOverflow += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                bytesOverflow -= value;
            }
        }


        /// <summary>
        /// Flow control.
        /// </summary>
        public enum FLOWCONTROL
        {
			FT_FLOW_NONE		= 0x0000,
			FT_FLOW_RTS_CTS		= 0x0100,
			FT_FLOW_DTR_DSR		= 0x0200,
			FT_FLOW_XON_XOFF	= 0x0400
		}
		
		/// <summary>
		/// Type of device info.
		/// </summary>
		public enum DEVICE_INFO
		{
			DESCRIPTION,
			SERIAL_NUMBER
		}
		
		/// <summary>
		/// Status of the device after an operation.
		/// </summary>
		public enum FT_STATUS
		{
			FT_OK,
			FT_INVALID_HANDLE,
			FT_DEVICE_NOT_FOUND,
			FT_DEVICE_NOT_OPENED,
			FT_IO_ERROR,
			FT_INSUFFICIENT_RESOURCES,
			FT_INVALID_PARAMETER,
			FT_INVALID_BAUD_RATE,
			FT_DEVICE_NOT_OPENED_FOR_ERASE,
			FT_DEVICE_NOT_OPENED_FOR_WRITE,
			FT_FAILED_TO_WRITE_DEVICE,
			FT_EEPROM_READ_FAILED,
			FT_EEPROM_WRITE_FAILED,
			FT_EEPROM_ERASE_FAILED,
			FT_EEPROM_NOT_PRESENT,
			FT_EEPROM_NOT_PROGRAMMED,
			FT_INVALID_ARGS,
			FT_OTHER_ERROR
		};
		
		/// <summary>
		/// Type of device purge.
		/// </summary>
		public enum PURGE
		{
			PURGE_RX,
			PURGE_TX,
			PURGE_BOTH
		};
		
		/// <summary>
		/// USB Baud rate.
		/// </summary>
		public enum BAUD_RATE
		{
			FT_BAUD_300		= 300,
			FT_BAUD_600		= 600,
			FT_BAUD_1200	= 1200,
			FT_BAUD_2400	= 2400,
			FT_BAUD_4800	= 4800,
			FT_BAUD_9600	= 9600,
			FT_BAUD_14400	= 14400,
			FT_BAUD_19200	= 19200,
			FT_BAUD_38400	= 38400,
			FT_BAUD_57600	= 57600,
			FT_BAUD_115200	= 115200,
			FT_BAUD_230400	= 230400,
			FT_BAUD_460800	= 460800,
			FT_BAUD_921600	= 921600
		}
		
		/// <summary>
		/// Number of data bits to expect per character.
		/// </summary>
		public enum WORD_LENGTH
		{
			FT_BITS_8	= 8,
			FT_BITS_7	= 7,
			FT_BITS_6	= 6,
			FT_BITS_5	= 5
		}
		
		/// <summary>
		/// Number of stop bits after each data character.
		/// </summary>
		public enum STOP_BITS
		{
			FT_STOP_BITS_1,
			FT_STOP_BITS_1_5,
			FT_STOP_BITS_2
		}

        /// <summary>
        /// Number of parity bits checked for each data character.
        /// </summary>		
		public enum PARITY
		{
			FT_PARITY_NONE,
			FT_PARITY_ODD,
			FT_PARITY_EVEN,
			FT_PARITY_MARK,
			FT_PARITY_SPACE
		}

		#region FTDI Driver DLL Imports
		//**************************************************************************//
		//********								FTDI Driver DLL Imports  				
		//**************************************************************************//
		
        
		//Support functions
		//FT_STATUS FT_ListDevices(PVOID pvArg1, PVOID pvArg2, DWORD dwFlags)
		[DllImport("FTD2XX.dll", EntryPoint="FT_ListDevices")]
		unsafe static private extern FT_STATUS FT_ListDevices(void* pvArg1, void* pvArg2, uint dwFlags);
		
		//FT_STATUS FT_OpenEx(PVOID pvArg1, DWORD dwFlags,FT_HANDLE *ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_OpenEx")]
		unsafe static private extern FT_STATUS FT_OpenEx(void* pvArg1, uint dwFlags, out uint ftHandle);
		
		//FT_STATUS FT_Close(FT_HANDLE ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_Close")]
		static private extern FT_STATUS FT_Close(uint ftHandle);


		//Config functions
		//FT_STATUS FT_SetBaudRate(FT_HANDLE ftHandle, ULONG dwBaudRate) 
		[DllImport("FTD2XX.dll", EntryPoint="FT_SetBaudRate")]
		static private extern FT_STATUS FT_SetBaudRate(uint ftHandle, uint dwBaudRate);
		
		//FT_STATUS FT_Purge(FT_HANDLE ftHandle, DWORD dwMask)
		[DllImport("FTD2XX.dll", EntryPoint="FT_Purge")]
		static private extern FT_STATUS FT_Purge(uint ftHandle, uint dwMask);
		
		//FT_STATUS FT_SetTimeouts(FT_HANDLE ftHandle, DWORD dwReadTimeout, DWORD dwWriteTimeout)
		[DllImport("FTD2XX.dll", EntryPoint="FT_SetTimeouts")]
		static private extern FT_STATUS FT_SetTimeouts(uint ftHandle, uint dwReadTimeout, uint dwWriteTimeout);
		
		//FT_STATUS FT_SetDtr(FT_HANDLE ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_SetDtr")]
		static private extern FT_STATUS FT_SetDtr(uint ftHandle);
		
		//FT_STATUS FT_ClrDtr(FT_HANDLE ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_ClrDtr")]
		static private extern FT_STATUS FT_ClrDtr(uint ftHandle);
		
		//FT_STATUS FT_SetRts(FT_HANDLE ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_SetRts")]
		static private extern FT_STATUS FT_SetRts(uint ftHandle);
		
		//FT_STATUS FT_ClrRts(FT_HANDLE ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_ClrRts")]
		static private extern FT_STATUS FT_ClrRts(uint ftHandle);
		
		//FT_STATUS FT_GetStatus(FT_HANDLE ftHandle, DWORD *lpdwAmountInRxQueue, DWORD *lpdwAmountInTxQueue, DWORD *lpdwEventStatus)
		[DllImport("FTD2XX.dll", EntryPoint="FT_GetStatus")]
		static private extern FT_STATUS FT_GetStatus(uint ftHandle, out uint lpdwAmountInRxQueue, out uint lpdwAmountInTxQueue, out uint lpdwEventStatus);
		
		//FT_STATUS FT_ResetDevice(FT_HANDLE ftHandle)
		[DllImport("FTD2XX.dll", EntryPoint="FT_ResetDevice")]
		static private extern FT_STATUS FT_ResetDevice(uint ftHandle);

		//Data functions
		
		//FT_STATUS FT_Write(FT_HANDLE ftHandle, LPVOID lpBuffer, DWORD dwBytesToWrite, LPDWORD lpdwBytesWritten)
		[DllImport("FTD2XX.dll", EntryPoint="FT_Write")]
		unsafe static private extern FT_STATUS FT_Write(uint ftHandle, void* lpBuffer, uint dwBytesToWrite, out uint lpdwBytesWritten);
		
		//FT_STATUS FT_Read(FT_HANDLE ftHandle, LPVOID lpBuffer, DWORD dwBytesToRead, LPDWORD lpdwBytesReturned)
		[DllImport("FTD2XX.dll", EntryPoint="FT_Read")]
		unsafe static private extern FT_STATUS FT_Read(uint ftHandle, void* lpBuffer, uint dwBytesToRead, out uint lpdwBytesReturned);


        //USB functions
		
		//FT_SetDataCharacteristics (FT_HANDLE ftHandle, UCHAR uWordLength, UCHAR uStopBits, UCHAR uParity)
		[DllImport("FTD2XX.dll", EntryPoint="FT_SetDataCharacteristics")]
		static private extern FT_STATUS FT_SetDataCharacteristics(uint ftHandle, byte uWordLength, byte uStopBits, byte uParity);
		
		//FT_SetFlowControl(FT_HANDLE ftHandle, USHORT FlowControl, UCHAR Xon, UCHAR Xoff)
		[DllImport("FTD2XX.dll", EntryPoint="FT_SetFlowControl")]
		static private extern FT_STATUS FT_SetFlowControl(uint ftHandle, ushort usFlowControl, byte uXon, byte uXoff);

        //FT_GetModemStatus(FT_HANDLE ftHandle, ULONG *lpdwModemStatus)
        [DllImport("FTD2XX.dll", EntryPoint = "FT_GetModemStatus")]
        static private extern FT_STATUS FT_GetModemStatus(uint ftHandle, ref uint lpdwModemStatus);

        //FT_SetUSBParameters(FT_HANDLE ftHandle, ULONG ulInTransferSize, ULONG ulOutTransferSize)
        [DllImport("FTD2XX.dll", EntryPoint = "FT_SetUSBParameters")]
        static private extern FT_STATUS FT_SetUSBParameters(uint ftHandle, uint dwInTransferSize, uint dwOutTransferSize);

        
        //FT_SetLatencyTimer(FT_HANDLE ftHandle, UCHAR LatencyTimer)
        [DllImport("FTD2XX.dll", EntryPoint = "FT_SetLatencyTimer")]
        static private extern FT_STATUS FT_SetLatencyTimer(uint ftHandle, byte ucTimer);
		
		#endregion




        private BytesAvailableHandler bytesAvailable;
        private BytesOverflowHandler bytesOverflow;

		//Member variables
		private static ArrayList m_ftHandleOpenList;
		private uint	m_ftHandle;
		private bool	m_bOpen;
		private FT_STATUS	m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
		
		/// <summary>
		/// This count is static and shared, and DeviceInfo relies on it.
		/// </summary>
		private static short	m_numDevices = 0;

		//DLL constructor and destructor
		public FTDI232Driver()
		{
			// The first instance makes the static list, and later ones share it, so handles
			// recorded by earlier instances stay tracked by IsOpen and NumOpenDevices.
			if (m_ftHandleOpenList == null)
				m_ftHandleOpenList = new ArrayList();
		}
	
		~FTDI232Driver()
		{
			//Close this instance's FTDI handle, if it is open; other instances keep theirs
			while(m_ftHandleOpenList.Contains(m_ftHandle))
			{
				SetReadThread(false, 0);
                FT_Close(m_ftHandle);
                m_ftHandleOpenList.Remove(m_ftHandle);
			}
		}


        /// <summary>
        /// True if device is open.
        /// </summary>
        public bool IsOpen
        {
            get
            {
                // A device counts as open only while its handle is in the shared list. The failure
                // paths and Close both remove it.
                return m_ftHandleOpenList.Contains(m_ftHandle);
            }
        }




        //Member variables
        private volatile bool m_bReadRunning = false;
  		private System.Threading.Thread m_threadRead;
		private byte[] m_bytesQueue;
		private uint m_queueWriteIndex;
		private uint m_queueReadIndex;
        private volatile bool m_readThreadWaiting = false;
        private volatile bool m_readThreadOperational = false;


        #region properties

        /// <summary>
        /// True if read thread is running.
        /// </summary>
        public bool IsReadThreadRunning
        {
            get
            {
                return m_bReadRunning;
            }
        }

        /// <summary>
        /// Gets number of bytes in read buffer.
        /// </summary>
        public uint NumInBytes
        {
            get
            {
                if (m_bReadRunning)
                {
                    if (m_queueWriteIndex == m_queueReadIndex)
                    {
                        return 0;
                    }
                    else
                    {
                        if (m_queueWriteIndex > m_queueReadIndex)
                        {
                            return (m_queueWriteIndex - m_queueReadIndex);
                        }
                        else
                        {
                            // The write index has wrapped past the end of the array. With a
                            // 1025-slot array, write 10 and read 1000 give 10 + 1025 - 1000 = 35
                            // pending bytes.
                            return (m_queueWriteIndex + ((uint)m_bytesQueue.GetLength(0)) - m_queueReadIndex);
                        }
                    }
                }
                else
                {
                    return NumberBytes();
                }
            }
        }

        /// <summary>
        /// Get number of bytes in device write buffer.
        /// </summary>
        public uint NumOutBytes
        {
            get
            {
                uint bytesInRxQueue;
                uint bytesInTxQueue;
                uint eventStatus;
                GetStatus(out bytesInRxQueue, out bytesInTxQueue, out eventStatus);
                return bytesInTxQueue;
            }
        }

        /// <summary>
        /// Gets number of open devices.
        /// </summary>
        public int NumOpenDevices
        {
            get
            {
                return m_ftHandleOpenList.Count;
            }
        }


        #endregion


		
		//Support functions
		
		/// <summary>
		/// Get the number of connected devices. The count is kept for DeviceInfo.
		/// </summary>
		/// <param name="numDevices">Number of devices.</param>
		/// <returns></returns>
		unsafe public static FT_STATUS NumberOfDevices(out uint numDevices)
		{
			uint count = 0;
			FT_STATUS ftStatus = FT_ListDevices((void*) &count, null, FT_LIST_NUMBER_ONLY);
			numDevices = count;
			m_numDevices = (short) count;
			return ftStatus;
		}
		
		/// <summary>
		/// Get device information.
		/// </summary>
		/// <param name="devNum">Zero-based device index.</param>
		/// <param name="devName">Device name.</param>
		/// <param name="devInfo">Type of device info.</param>
		/// <returns></returns>
		unsafe public static FT_STATUS DeviceInfo(uint devNum, out string devName, DEVICE_INFO devInfo)
		{
			// m_numDevices is the count NumberOfDevices last found; while it is 0, no index is
			// accepted.
			if (m_numDevices==0)
			{
				throw new System.Exception("No devices enumerated");
			}
			
			// This check uses greater-than, so an index equal to the count passes it.
			if (devNum>m_numDevices)
			{
				throw new System.Exception("Invalid device number");
			}
			
			FT_STATUS ftStatus = FT_STATUS.FT_OTHER_ERROR;
			byte[] devByteName = new byte[64];
			
			devName = "";
			fixed(byte* pbDevName = devByteName)
			{
				if (devInfo==DEVICE_INFO.DESCRIPTION)
				{
					// With FT_LIST_BY_INDEX the first argument is the index itself cast to a
					// pointer, not an address. The driver writes a NUL-terminated string into the
					// 64-byte buffer.
					ftStatus = FT_ListDevices((void*) devNum, (void*) pbDevName, FT_LIST_BY_INDEX | FT_OPEN_BY_DESCRIPTION);
				}
				else if (devInfo==DEVICE_INFO.SERIAL_NUMBER)
				{
					ftStatus = FT_ListDevices((void*) devNum, (void*) pbDevName, FT_LIST_BY_INDEX | FT_OPEN_BY_SERIAL_NUMBER);
				}
				
				ASCIIEncoding encoding = new ASCIIEncoding();
				devName = encoding.GetString(devByteName, 0, devByteName.Length);
				// The name ends at the first NUL. Decoding is done twice: the whole buffer is
				// decoded once only to find that position.
				int nameLength = devName.IndexOf('\0', 0);
				
				devName = encoding.GetString(devByteName, 0, nameLength);
				devName.TrimEnd(null);
			}
			
			return ftStatus;
		}
		
		/// <summary>
		/// Open device and connect.
		/// </summary>
		/// <param name="devDetails">String specifying serial number or description.</param>
		/// <param name="devInfo">Type of device info.</param>
		/// <returns>True if sucessful.</returns>
		unsafe public bool Open(string devDetails, DEVICE_INFO devInfo)
		{
			
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			m_bOpen = false;
			m_ftHandle = 0xFFFFFFFF;
			
			if (devDetails.Length==0)
			{
				throw new System.Exception("Cannot open device - No device details specified");
			}
			
			ASCIIEncoding encoding = new ASCIIEncoding();
			// The string is passed as a raw pointer, so the NUL terminator that the driver reads up
			// to is appended. Characters outside ASCII are encoded as '?'.
			byte[] devDetailsArr = encoding.GetBytes(devDetails + '\0');
			
			fixed(byte* pbDevDetails = devDetailsArr)
			{
				if (devInfo==DEVICE_INFO.DESCRIPTION)
				{
					m_ftStatus = FT_OpenEx((void*) pbDevDetails, FT_OPEN_BY_DESCRIPTION, out m_ftHandle);
				}
				else if (devInfo==DEVICE_INFO.SERIAL_NUMBER)
				{
					m_ftStatus = FT_OpenEx((void*) pbDevDetails, FT_OPEN_BY_SERIAL_NUMBER, out m_ftHandle);
				}
				
			}
			
			// 0xFFFFFFFF is used throughout this class as the no-handle value. An FT_OK status
			// alone is not enough.
			m_bOpen = (m_ftStatus==FT_STATUS.FT_OK) && (m_ftHandle != 0xFFFFFFFF);
			
			//Add handle to open list
			if (m_bOpen)
			{
				// The handle must be listed before configuring, because SetBaudRate, PurgeIO and
				// SetTimeouts all throw unless IsOpen is true.
				m_ftHandleOpenList.Add(m_ftHandle);
                // Every open resets the device to 9600 baud, empties both buffers and sets 3000 ms
                // read and write timeouts. Any failure among these closes the handle again.
                m_bOpen = SetBaudRate(BAUD_RATE.FT_BAUD_9600);
				m_bOpen &= PurgeIO(PURGE.PURGE_BOTH);
				m_bOpen &= SetTimeouts(3000, 3000);
			}
			
			// This path also runs when FT_OpenEx failed. FT_Close then gets 0xFFFFFFFF or whatever
			// the driver returned.
			if (m_bOpen==false)
			{
				FT_Close(m_ftHandle);
				m_ftHandleOpenList.Remove(m_ftHandle);
				m_ftHandle = 0xFFFFFFFF;
			}
			
			return m_bOpen;
		}
		
		/// <summary>
		/// Close device.
		/// </summary>
		/// <returns>True if sucessful.</returns>
		public bool Close()
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;


            // The read thread must stop before the handle is closed, or it would keep calling
            // FT_Read on a closed handle.
            SetReadThread(false, 0);
            m_ftStatus = FT_Close(m_ftHandle);
		    m_ftHandleOpenList.Remove(m_ftHandle);
            m_ftHandle = 0xFFFFFFFF;
			
			return m_ftStatus==FT_STATUS.FT_OK;
		}

		/// <summary>
		/// Gets last error result.
		/// </summary>
		/// <returns>Result string.</returns>
		public string GetLastResult()
		{
			return m_ftStatus.ToString();
		}

		/// <summary>
		/// Sets USB baud rate of device.
		/// </summary>
		/// <param name="baudRate">Baud rate in bits per sec.</param>
		/// <returns>True if sucessful.</returns>
		public bool SetBaudRate(FTDI232Driver.BAUD_RATE baudRate)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			
			if (IsOpen==false)
			{
				throw new System.Exception("Error - Device not open");
			}
			
		    m_ftStatus = FT_SetBaudRate(m_ftHandle, (uint)baudRate);
			return m_ftStatus==FT_STATUS.FT_OK;
		}

		/// <summary>
		/// Clears buffers on device.
		/// </summary>
		/// <param name="purgeType">Rx, Tx or both buffer.</param>
		/// <returns>True if sucessful.</returns>
		public bool PurgeIO(FTDI232Driver.PURGE purgeType)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			
			if (IsOpen==false)
			{
				throw new System.Exception("Error - Device not open");
			}
			
			switch(purgeType)
			{
				case PURGE.PURGE_BOTH:
					// The PURGE enum values are 0, 1 and 2, so they are mapped to the driver's bit
					// masks here rather than passed through directly.
					m_ftStatus = FT_Purge(m_ftHandle, FT_PURGE_TX | FT_PURGE_RX);
					break;
				case PURGE.PURGE_RX:
					m_ftStatus = FT_Purge(m_ftHandle, FT_PURGE_RX);
					break;
				case PURGE.PURGE_TX:
					m_ftStatus = FT_Purge(m_ftHandle, FT_PURGE_TX);
					break;
			}
			
			return m_ftStatus==FT_STATUS.FT_OK;
		}

		/// <summary>
		/// Sets device timeouts for read and write operations.
		/// </summary>
		/// <param name="readTimeoutMS">Time in ms for read timeout.</param>
		/// <param name="writeTimeoutMS">Time in ms for write timeout.</param>
		/// <returns>True if sucessful.</returns>
		public bool SetTimeouts(uint readTimeoutMS, uint writeTimeoutMS)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			
			if (IsOpen==false)
			{
				throw new System.Exception("Error - Device not open");
			}
			
			m_ftStatus = FT_SetTimeouts(m_ftHandle, readTimeoutMS, writeTimeoutMS);
			return m_ftStatus==FT_STATUS.FT_OK;
		}

		/// <summary>
		/// Configure DTR signal to set or clear.
		/// </summary>
		/// <param name="setDTR">Setting.</param>
		/// <returns>True if sucessful.</returns>
		public bool ConfigDTR(bool setDTR)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			
			if (IsOpen==false)
			{
				throw new System.Exception("Error - Device not open");
			}
			
            if (setDTR)
            {
                m_ftStatus = FT_SetDtr(m_ftHandle);
            }
            else
            {
                m_ftStatus = FT_ClrDtr(m_ftHandle);
            }
	
			return m_ftStatus==FT_STATUS.FT_OK;
		}

		/// <summary>
		/// Configure RTS signal to set or clear.
		/// </summary>
		/// <param name="setRTS">Setting.</param>
		/// <returns>True if sucessful.</returns>
		public bool ConfigRTS(bool setRTS)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;

			if (IsOpen==false)
			{
				throw new System.Exception("Error - Device not open");
			}

			if (setRTS)
			{
				m_ftStatus = FT_SetRts(m_ftHandle);
			}
			else
			{
				m_ftStatus = FT_ClrRts(m_ftHandle);
			}
			return m_ftStatus==FT_STATUS.FT_OK;
		}

		/// <summary>
		/// Turn on or off RS232 power.
		/// </summary>
		/// <param name="on">Setting.</param>
		/// <returns>True if sucessful.</returns>
		public bool RS232Power(bool on)
		{
			if (IsOpen==false)
			{
				throw new System.Exception("Error - Device not open");
			}
			
			bool bResult;
			// Power is taken from the control lines. On means RTS set and DTR clear, off means the
			// reverse. Both calls run even if the first fails.
			if (on)
			{ 
               bResult = ConfigRTS(true);
			   bResult &= ConfigDTR(false);
			} 
			else
            {
               bResult = ConfigRTS(false);
               bResult &= ConfigDTR(true);
			}
            return bResult;
       }

		/// <summary>
		/// Gets the status of the device.
		/// </summary>
		/// <param name="bytesInRxQueue">Number of bytes in Rx queue.</param>
		/// <param name="bytesInTxQueue">Number of bytes in Tx queue.</param>
		/// <param name="eventStatus">Event status.</param>
		/// <returns>True if sucessful.</returns>
        public bool GetStatus(out uint bytesInRxQueue, out uint bytesInTxQueue, out uint eventStatus)
		{
			bytesInRxQueue = 0;
			bytesInTxQueue = 0;
			eventStatus = 0;
			
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			
			// No IsOpen check is made, so on a closed instance this calls the driver with
			// 0xFFFFFFFF. The outputs are zeroed first in case the driver leaves them unset.
			m_ftStatus = FT_GetStatus(m_ftHandle, out bytesInRxQueue, out bytesInTxQueue, out eventStatus);
			return m_ftStatus==FT_STATUS.FT_OK;
		}
	
		/// <summary>
		/// Test for open error.
		/// </summary>
		/// <returns>True if error has ocurred.</returns>
		public bool IsError()
		{
			return m_ftStatus!=FT_STATUS.FT_OK;
		}
		
		/// <summary>
		/// Gets number of bytes in the device read buffer.
		/// </summary>
		/// <returns></returns>
		private uint NumberBytes()
		{
			uint bytesInRxQueue;
			uint bytesInTxQueue;
			uint eventStatus;
			
			GetStatus(out bytesInRxQueue, out bytesInTxQueue, out eventStatus);
			
			return bytesInRxQueue;
		}
		
		/// <summary>
		/// Reset the USB device.
		/// </summary>
		/// <returns></returns>
		public bool ResetDevice()
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			m_ftStatus = FT_ResetDevice(m_ftHandle);
			return m_ftStatus==FT_STATUS.FT_OK;
		}
		
		/// <summary>
		/// Write string.
		/// </summary>
		/// <param name="str">String to write.</param>
		/// <param name="terminateString">If true then add "\0" end of string character.</param>
		/// <returns>True if sucessful.</returns>
		unsafe public bool WriteString(string str, bool terminateString)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			
			// A terminator is added only when the string does not already contain one anywhere.
			if (terminateString)
			{
				if (str.IndexOf('\0')==-1)
				{
					str += '\0';
				}
			}
			
			uint bytesWritten;
			uint bytesToWrite;
			// Latin-1 writes each character 0 to 255 as the one byte it stands for.
			Encoding encoding = Encoding.GetEncoding("iso-8859-1");
			byte[] arr = encoding.GetBytes(str);
			bytesToWrite = (uint) arr.Length;
			
			fixed (byte* pbBuff = arr)
			{
				m_ftStatus = FT_Write(m_ftHandle, (void*) pbBuff, bytesToWrite, out bytesWritten);
			}
			
   			// Success also requires that every byte was written, since a write timeout can return
   			// FT_OK with a partial count.
   			return (m_ftStatus==FT_STATUS.FT_OK) && (bytesWritten == bytesToWrite);        
		}
		
		/// <summary>
		/// Write array of bytes to device.
		/// </summary>
		/// <param name="bytes">Bytes to write.</param>
		/// <returns>True if sucessful.</returns>
		unsafe public bool WriteBytes(byte[] bytes)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			uint bytesWritten;
			uint bytesToWrite;
			bytesToWrite = (uint) bytes.Length;
			
			fixed (byte* pbBuff = bytes)
			{
				m_ftStatus = FT_Write(m_ftHandle, (void*) pbBuff, bytesToWrite, out bytesWritten);
			}
			
   			return (m_ftStatus==FT_STATUS.FT_OK) && (bytesWritten == bytesToWrite);        
		}
		
		unsafe public bool WriteBytes(byte[] bytes, int length)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			uint bytesWritten;
			uint bytesToWrite;
			// The length is not checked against the array, and FT_Write reads that many bytes from
			// the pinned buffer.
			bytesToWrite = (uint) length;
			
			fixed (byte* pbBuffer = bytes)
			{
				m_ftStatus = FT_Write(m_ftHandle, (void*) pbBuffer, bytesToWrite, out bytesWritten);
			}
			
			return (m_ftStatus==FT_STATUS.FT_OK) && (bytesWritten==bytesToWrite);
		}
		
		/// <summary>
		/// Read string from read buffer.
		/// </summary>
		/// <param name="str">Destination string.</param>
		/// <returns>True if sucessful.</returns>
		unsafe public bool ReadString(out string str)
		{
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;
			str = "";

		    // This holds off the read thread's next fill and waits for any fill in progress to
		    // finish before the read index is moved. It polls every 100 ms, so a read can stall
		    // for that long.
		    m_readThreadWaiting = true;
		    while (m_readThreadOperational)
		    {
		        Thread.Sleep(100);
		    }

            uint bytesRead;
            uint bytesToRead = NumInBytes;
				if(bytesToRead > 0)
				{
					if (m_bReadRunning)
					{
						// NumInBytes is taken once, after the handshake. Bytes are copied one by
						// one into chars, so each byte becomes a char of the same value rather
						// than going through ASCII decoding as in the direct FT_Read path.
						for(long ii=0; ii<bytesToRead; ii++)
						{
							str += (char) m_bytesQueue[m_queueReadIndex];
							m_queueReadIndex = (m_queueReadIndex+1) % ((uint) m_bytesQueue.GetLength(0));
						}
						m_ftStatus = FT_STATUS.FT_OK;
					}
					else
					{
						byte[] bytes = new byte[bytesToRead];
						fixed (byte* pbRxDat = bytes)
						{
							m_ftStatus  = FT_Read(m_ftHandle, pbRxDat, bytesToRead, out bytesRead);
						}
						ASCIIEncoding encoding = new ASCIIEncoding();
						str = encoding.GetString(bytes, 0, bytes.Length);
					}
				}
				
			m_readThreadWaiting = false;

			return m_ftStatus==FT_STATUS.FT_OK;
		}
		
		/// <summary>
		/// Read bytes from device.
		/// </summary>
		/// <param name="bytes">Destination byte array.</param>
		/// <returns>Number of bytes read.</returns>
		unsafe public uint ReadBytes(ref byte[] bytes)
		{
			uint bytesRead = 0;
			m_ftStatus = FT_STATUS.FT_OTHER_ERROR;

            m_readThreadWaiting = true;
            while (m_readThreadOperational)
            {
                Thread.Sleep(100);
            }

		    uint bytesToRead = NumInBytes;
            //insures that we are only reading what will fit into our array
            bytesToRead = Math.Min(bytesToRead, (uint)bytes.Length);

            if (bytesToRead > 0)
			{
				if (m_bReadRunning)
				{
					for(long ii=0; ii<bytesToRead; ii++)
					{
						bytes[ii] = m_bytesQueue[m_queueReadIndex];
						m_queueReadIndex = (m_queueReadIndex+1) % ((uint) m_bytesQueue.GetLength(0));
					}
					bytesRead = bytesToRead;
					m_ftStatus = FT_STATUS.FT_OK;
				}
				else
				{
					byte[] bytesTemp = new byte[bytesToRead];
					fixed (byte* pbRxDat = bytesTemp)
					{
						m_ftStatus  = FT_Read(m_ftHandle, pbRxDat, bytesToRead, out bytesRead);
					}
					// The full requested count is copied even if FT_Read returned fewer bytes. The
					// tail then holds zeros from the new temporary array.
					for (long ii=0; ii<bytesToRead; ii++)
					{
						bytes[ii] = bytesTemp[ii];
					}
				}
			}
			
			m_readThreadWaiting = false;
			
			if (m_ftStatus==FT_STATUS.FT_OK)
			{
				return bytesRead;
			}
			else
			{
				return 0;
			}
		}
		
		/// <summary>
		/// Configures low-level read function - Read running as separate thread and fills a circular buffer, 
		/// so no callbacks.
		/// </summary>
		/// <param name="run">If true let thread run continuously otherwise stop thread.</param>
		/// <param name="circularBufferSize">Size of circular buffer.</param>
		/// <returns></returns>
		public bool SetReadThread(bool run, uint circularBufferSize)
		{
		
			if (run)
			{
				if (m_bReadRunning==false)
				{
					m_queueReadIndex = 0;
					m_queueWriteIndex = 0;
					// One extra slot is allocated because a full queue keeps one slot unused. A
					// request for 1024 bytes gives an array of 1025, which holds at most 1024
					// pending bytes. A size of 0 gives a one-slot array that can never hold data,
					// so every received byte counts as overflow.
					m_bytesQueue = new Byte[circularBufferSize+1];
					
					m_bReadRunning = true;
					
					//Create thread
					m_threadRead = new System.Threading.Thread(new ThreadStart(readFunction));
                    m_threadRead.IsBackground = true;

					m_threadRead.Start();
					
					return true;
				}
				else
				{
					return false;
				}
			}
			else
			{
				if (m_bReadRunning)
				{
					m_bReadRunning = false;
                    // The flag is cleared first so the loop exits. The interrupt then wakes the
                    // thread from Sleep, and Join waits for it before the handle is closed or the
                    // queue is replaced.
                    m_threadRead.Interrupt();
                    m_threadRead.Join();
					return true;
				}
				else
				{
					return false;
				}
			}
		}
		
		/// <summary>
		/// Low level read function.
		/// </summary>
		unsafe private void readFunction()
		{
			uint bytesToRead = 0;
			uint bytesRead = 0;
			
			try
			{
				while (m_bReadRunning)
				{
					bytesRead = 0;
					bool bQueueOverflow = false;
					
					System.Threading.Thread.Sleep(50);

				    // This flag and m_readThreadWaiting form a handshake with ReadString and
				    // ReadBytes. The reader sets waiting and spins until operational is false.
				    // This thread announces itself and then yields while a reader is active,
				    // clearing its flag while it waits so that the reader can go on, so only one
				    // side moves the queue indices at a time.
				    m_readThreadOperational = true;
				    while (m_readThreadWaiting)
				    {
				        m_readThreadOperational = false;
				        Thread.Sleep(10);
				        m_readThreadOperational = true;
				    }
					
					if ((bytesToRead=NumberBytes())>0)
					{
						byte[] bytesTemp = new byte[bytesToRead];
						fixed (byte* pbRxDat = bytesTemp)
						{
							m_ftStatus = FT_Read(m_ftHandle, pbRxDat, bytesToRead, out bytesRead);

							for (long ii=0; ii<bytesRead; ii++)
							{
								// Only bytesRead entries are copied, which may be fewer than
								// bytesToRead when the read times out or fails. Each byte is
								// stored at the write index before the index advances.
								m_bytesQueue[m_queueWriteIndex] = bytesTemp[ii];
								uint writeIndex = m_queueWriteIndex;
								m_queueWriteIndex =  (m_queueWriteIndex+1) % ((uint)m_bytesQueue.GetLength(0));
								
								// The queue is full when advancing the write index would make it
								// equal the read index. The write index is rolled back, so one
								// slot always stays empty and full is never mistaken for empty.
								// The remaining bytes of this transfer are dropped, and only the
								// bytes queued are reported.
								if (m_queueWriteIndex==m_queueReadIndex) 
								{
									m_queueWriteIndex = writeIndex;
									bQueueOverflow = true;
									bytesRead = (uint) ii;
									break;
								}
							}
						}
					}
				    // Cleared before the events are raised, so a handler that calls ReadString or
				    // ReadBytes does not spin forever waiting on its own thread.
				    m_readThreadOperational = false;
					
					// Handlers run on the background read thread, not on the caller's thread.
					// Overflow is reported before the byte count of the same pass.
					if ((bQueueOverflow==true) && (bytesOverflow!=null))
						bytesOverflow(this); 
					
					if ((bytesRead>0) && (bytesAvailable!=null))
						bytesAvailable(this, bytesRead);
						
				}
			}
			catch  (ThreadInterruptedException)
			{
                m_readThreadOperational = false;
			}
		}
		
		
		
		/// <summary>
		/// Low-level set or controlling the data characteristics of the device.
		/// </summary>
		/// <param name="wordLength">Word length.</param>
		/// <param name="stopBits">Number of stop bits.</param>
		/// <param name="parity">Parity.</param>
		/// <returns>True if sucessful.</returns>
		public bool SetDataCharacteristics(WORD_LENGTH wordLength, STOP_BITS stopBits, PARITY parity)
		{
			// The enums are passed as raw bytes. Word length is the bit count and stop bits and
			// parity are their ordinal values. Unlike the setters above, this does not check
			// IsOpen.
			m_ftStatus = FT_SetDataCharacteristics(m_ftHandle, (byte) wordLength, (byte) stopBits, (byte) parity);
			return m_ftStatus == FT_STATUS.FT_OK;
		}
		
		/// <summary>
		/// Low-level set or configure the flow control characteristics of the device.
		/// </summary>
		/// <param name="flowcontrol">Flow control.</param>
		/// <param name="Xon">Xon value.</param>
		/// <param name="Xoff">Xoff value.</param>
		/// <returns>True if sucessful.</returns>
		public bool SetFlowControl(FLOWCONTROL flowcontrol, char Xon, char Xoff)
		{
			// Xon and Xoff are cut to their low byte.
			m_ftStatus = FT_SetFlowControl(m_ftHandle, (ushort) flowcontrol, (byte) Xon, (byte) Xoff);
			return m_ftStatus == FT_STATUS.FT_OK;
		}

        /// <summary>
        /// Sets the USB IN and OUT transfer sizes.
        /// </summary>
        /// <param name="InTransferSize">IN transfer size.</param>
        /// <param name="OutTransferSize">Out transfer size.</param>
        /// <returns>True if sucessful.</returns>
        public bool SetUSBParameters(uint InTransferSize, uint OutTransferSize)
        {
            m_ftStatus = FT_SetUSBParameters(m_ftHandle, InTransferSize, OutTransferSize);
			return m_ftStatus == FT_STATUS.FT_OK;
        }
        
        /// <summary>
        /// Set the latency timer to the specified value.
        /// </summary>
        /// <param name="LatencyTimer">Latency timer.</param>
        /// <returns>True if sucessful.</returns>
        public bool SetLatencyTimer(int LatencyTimer)
        {
            // Values outside 0 to 255 wrap when cast to byte. For example, 256 becomes 0.
            m_ftStatus = FT_SetLatencyTimer(m_ftHandle, (byte) LatencyTimer);
			return m_ftStatus == FT_STATUS.FT_OK;
        }
        
        #region CTS Check
        /// <summary>
        /// Check whether the cable is in.
        /// </summary>
        /// <returns>True if the CTS line is set.</returns>
        public bool GetCTS()
        {
			uint modemStatus = 0;
            m_ftStatus = FT_GetModemStatus(m_ftHandle, ref modemStatus);
			// Bit 0x0010 of the modem status is read as the CTS line. A failed call leaves modemStatus
			// at 0, which reports false.
			return (modemStatus & 0x0010) !=0 ;
        }
        #endregion
	}
}
