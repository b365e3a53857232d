/*
 * Holds a byte count in one long field and converts it to and from decimal units (powers of 1000)
 * and binary units (powers of 1024). Each From method overwrites the stored count, and each To
 * method divides it by its unit. The two toString methods pick the largest unit the count strictly
 * exceeds and append its symbol.
 */
using Microsoft.VisualBasic;
namespace SeldaRio.Converters
{
    public class ByteSizeConverter
    {
        //DEZIMAL
        public const int BytesInKiloByte = 1000;
        public const int BytesInMegaByte = 1000000;
        public const int BytesInGigaByte = 1000000000;
        public const long BytesInTeraByte = 1000000000000L;
        //BINARY
        public const int BytesInKibiByte = 1024;
        public const int BytesInMebiByte = 1048576;
        public const int BytesInGibiByte = 1073741824;
        public const long BytesInTebiByte = 1099511627776L;
        public const string UnitByte ="byte";

        public const string UnitKiloByte = ("kB");
        public const string UnitMegaByte = ("MB");
        public const string UnitGigaByte = ("GB"); 
        public const string UnitTeraByte = ("TB");

        public const string UnitKibiByte = ("KiB");
        public const string UnitMebiByte = ("MiB");
        public const string UnitGibiByte = ("GiB");
        public const string UnitTebiByte = ("TiB");

        /// <summary>
        /// Set only by the From methods and starts at 0; negative counts are accepted and fall to
        /// the plain byte branch when formatted.
        /// </summary>
        private long _Bytes;
 
        public ByteSizeConverter()
        {
            _Bytes = 0;
        }

        public void FromBytes(long bytes)
        {
            _Bytes = bytes;
        }

        public void FromKiloBytes(long KiloBytes)
        {
            // The int literal is widened to long, and checked makes an overflow throw
            // OverflowException instead of wrapping.
            _Bytes = checked(KiloBytes * 1000);
        }

        public void FromMegaBytes(long MegaBytes)
        {
            _Bytes = checked(MegaBytes * 1000000);
        }

        public void FromGigaBytes(long GigaBytes)
        {
            _Bytes = checked(GigaBytes * 1000000000);
        }

        public void FromTeraBytes(long TeraBytes)
        {
            // The product passes long.MaxValue for more than 9,223,372 terabytes, which throws
            // OverflowException.
            _Bytes = checked(TeraBytes * BytesInTeraByte);
        }

        //Binary
        public void FromKibiBytes(long KibiBytes)
        {
            _Bytes = checked(KibiBytes * 1024);
        }

        public void FromMebiBytes(long MebiBytes)
        {
            _Bytes = checked(MebiBytes * 1048576);
        }

        public void FromGibiBytes(long GibiBytes)
        {
            _Bytes = checked(GibiBytes * 1073741824);
        }

        public void FromTebiBytes(long TebiBytes)
        {
            // Tebibytes times 2^40 passes long.MaxValue from 8,388,608 upward, so the largest
            // accepted input is 8,388,607.
            _Bytes = checked(TebiBytes * BytesInTebiByte);
        }
        
        public long ToBytes()
        {
            return _Bytes;
        }
        
        public float ToKiloBytes()
        {
            // Dividing by a double literal avoids integer division: 1500 bytes gives 1.5, not 1.
            // The float result keeps about seven significant digits.
            return (float)(_Bytes / 1000d);
        }

        public float ToMegaBytes()
        {
            return (float)(_Bytes / 1000000d);
        }

        public float ToGigaBytes()
        {
            return (float)(_Bytes / 1000000000d);
        }

        public double toTeraBytes()
        {
            return (_Bytes / 1000000000000d);
        }

        //binary

        public float ToKibiBytes()
        {
            return (float)(_Bytes / 1024d);
        }

        public float ToMebiBytes()
        {
            return (float)(_Bytes / 1048576d);
        }

        public float ToGibiBytes()
        {
            return (float)(_Bytes / 1073741824d);
        }

        public double toTebiBytes()
        {
            return (_Bytes / 1099511627776d);
        }

        public string toStringDezimal()
        {
            // Comparisons are strict: exactly 1000 bytes shows as "1000byte" and 1001 as "1.00kB",
            // and 1,500,000 gives "1.50MB". "F" uses the current culture's decimal separator and
            // default decimal count, and no space separates number and unit.
            if (_Bytes > BytesInTeraByte)
            {
                return toTeraBytes().ToString("F") + UnitTeraByte;
            }else if (_Bytes > BytesInGigaByte)
            {
                return ToGigaBytes().ToString("F") + UnitGigaByte;
            }
            else if (_Bytes > BytesInMegaByte)
            {
                return ToMegaBytes().ToString("F") + UnitMegaByte;
            }
            else if (_Bytes > BytesInKiloByte)
            {
                return ToKiloBytes().ToString("F") + UnitKiloByte;
            }
            else
            {
                return _Bytes.ToString() + UnitByte;
            }
        }

        public string toStringBinary()
        {
            // Same scheme in steps of 1024: 1536 bytes gives "1.50KiB", while exactly 1024 gives
            // "1024byte".
            if (_Bytes > BytesInTebiByte)
            {
                return toTebiBytes().ToString("F") + UnitTebiByte;
            }
            else if (_Bytes > BytesInGibiByte)
            {
                return ToGibiBytes().ToString("F") + UnitGibiByte;
            }
            else if (_Bytes > BytesInMebiByte)
            {
                return ToMebiBytes().ToString("F") + UnitMebiByte;
            }
            else if (_Bytes > BytesInKibiByte)
            {
                return ToKibiBytes().ToString("F") + UnitKibiByte;
            }
            else
            {
                return _Bytes.ToString() + UnitByte;
            }
        }
    }
}
