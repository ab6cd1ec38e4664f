// Stand-in for the outside RS232 serial port class, which isn't on this machine. It hands on to
// System.IO.Ports.SerialPort: port n is "COMn", as the program names its ports.
using System;
using System.IO.Ports;

public class RS232
{
    public enum DataParity { Parity_None = Parity.None, Parity_Odd = Parity.Odd, Parity_Even = Parity.Even }
    public enum DataStopBit { StopBit_1 = StopBits.One, StopBit_2 = StopBits.Two }

    /// <summary>Milliseconds a Read waits for its bytes.</summary>
    private const int ReadTimeout = 100;

    private SerialPort m_Port;

    public void Open(int port, int baudRate, int dataBits, DataParity parity, DataStopBit stopBit, int bufferSize)
    {
        Close();
        var serial = new SerialPort("COM" + port, baudRate, (Parity)parity, dataBits, (StopBits)stopBit)
        {
            ReadBufferSize = bufferSize,
            WriteBufferSize = bufferSize,
            ReadTimeout = ReadTimeout
        };
        serial.Open();
        m_Port = serial;
    }

    public void Write(byte[] data)
    {
        m_Port.Write(data, 0, data.Length);
    }

    /// <summary>Reads count bytes; throws TimeoutException when they don't come.</summary>
    public byte[] Read(int count)
    {
        var data = new byte[count];
        int read = 0;
        while (read < count) read += m_Port.Read(data, read, count - read);
        return data;
    }

    public void ClearInputBuffer()
    {
        m_Port.DiscardInBuffer();
    }

    public void Close()
    {
        if (m_Port == null) return;
        m_Port.Close();
        m_Port = null;
    }
}
