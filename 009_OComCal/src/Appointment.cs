/*
 * Maps each fixed-width text line to one appointment record through FileHelpers, with the column
 * widths, trimming, blank-field defaults and converters declared on the public fields in their
 * column order. The nested converters turn the raw text into ints, bools, SSNs and single-line
 * comments on reading, and back into text on writing. The SSN converter is the only caller of the
 * static EncryptSSN and DecryptSSN pair, which reverse each other.
 */
using FileHelpers;
using System;

[FixedLengthRecord()]
public class Appointment
{
    [FieldFixedLength(8), FieldTrim(TrimMode.Both)]
    public string preparer;
    [FieldFixedLength(1), FieldTrim(TrimMode.Both), FieldNullValue("I")]
    public string apptType;
    [FieldFixedLength(20), FieldTrim(TrimMode.Both)]
    public string firstName;
    [FieldFixedLength(20), FieldTrim(TrimMode.Both)]
    public string lastName;
    [FieldFixedLength(40), FieldTrim(TrimMode.Both)]
    public string companyName;
    [FieldFixedLength(1), FieldTrim(TrimMode.Both), FieldNullValue("X")]
    public string clientStat;
    [FieldFixedLength(9), FieldTrim(TrimMode.Both), FieldConverter(typeof(SSNConverter))]
    public string ssn;
    [FieldFixedLength(10), FieldTrim(TrimMode.Both)]
    public string phoneDay;
    [FieldFixedLength(4), FieldTrim(TrimMode.Both)]
    public string extDay;
    [FieldFixedLength(10), FieldTrim(TrimMode.Both)]
    public string phoneEve;
    [FieldFixedLength(4), FieldTrim(TrimMode.Both)]
    public string extEve;
    [FieldFixedLength(10), FieldTrim(TrimMode.Both)]
    public string phoneCell;
    [FieldFixedLength(200), FieldTrim(TrimMode.Both), FieldConverter(typeof(crlfRemover))]
    public string comment;
    [FieldFixedLength(35), FieldTrim(TrimMode.Both)]
    public string street;
    [FieldFixedLength(20), FieldTrim(TrimMode.Both)]
    public string city;
    [FieldFixedLength(2), FieldTrim(TrimMode.Both)]
    public string st;
    [FieldFixedLength(9), FieldTrim(TrimMode.Both)]
    public string zip;
    [FieldFixedLength(80), FieldTrim(TrimMode.Both)]
    public string email;
    [FieldFixedLength(38), FieldTrim(TrimMode.Both)]
    public string groupGUID;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool privateFlag;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool reminder;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool batch;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool imported;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool exported;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool groupFlag;
    [FieldFixedLength(1), FieldConverter(typeof(BooleanConverter)), FieldNullValue(false)]
    public bool deleted;

    [FieldFixedLength(6), FieldConverter(typeof(intconvert))]
    public int recordNumber;
    [FieldFixedLength(38), FieldTrim(TrimMode.Both)]
    public string recurrenceGUID;
    [FieldFixedLength(1), FieldTrim(TrimMode.Both)]
    public string recurrenceType;
    [FieldFixedLength(4), FieldConverter(typeof(intconvert))]
    public int weekDays;
    [FieldFixedLength(4), FieldConverter(typeof(intconvert))]
    public int weekOfMonth;
    /// <summary>
    /// Each date column is 19 characters wide, which is exactly the length of the "MM/dd/yyyy
    /// HH:mm:ss" pattern.
    /// </summary>
    [FieldFixedLength(19), FieldConverter(ConverterKind.Date, "MM/dd/yyyy HH:mm:ss")]
    public DateTime recurrenceEnd;

    [FieldFixedLength(19), FieldConverter(ConverterKind.Date, "MM/dd/yyyy HH:mm:ss")]
    public DateTime start;
    [FieldFixedLength(19), FieldConverter(ConverterKind.Date, "MM/dd/yyyy HH:mm:ss")]
    public DateTime end;

    [FieldFixedLength(1), FieldTrim(TrimMode.Both)]
    public string showedUp;


    /// <summary>
    /// Parses trimmed column text as Int32, so a column with spaces on both sides still reads, but
    /// a blank column makes Convert.ToInt32 throw a FormatException.
    /// </summary>
    internal class intconvert : ConverterBase
    {
        public override object StringToField(string from)
        {
            int i = Convert.ToInt32((from.TrimEnd().TrimStart()));
            return i;
        }

        public override string FieldToString(object from)
        {
            return base.FieldToString(from);
        }
    }



    /// <summary>
    /// Reading yields false only for the exact text "F". Any other value, including "T", "N" or
    /// "0", reads as true.
    /// </summary>
    internal class BooleanConverter : ConverterBase
    {
        public override object StringToField(string from)
        {
            if (from == "F")
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        public override string FieldToString(object from)
        {
            return base.FieldToString(from);
        }
    }

    /// <summary>
    /// Stores the SSN on disk in its encoded form and holds it in the record as nine decimal
    /// digits. Both directions map blank or missing values to nine spaces instead of calling the
    /// codec.
    /// </summary>
    internal class SSNConverter : ConverterBase
    {
        public override object StringToField(string from)
        {
            if (from.Trim() == "")
            {
                return new string(' ', 9);
            }
            else
            {
                return DecryptSSN(from);
            }
        }

        public override string FieldToString(object from)
        {
            if (from == null || from.ToString().Trim() == "")
            {
                return new string(' ', 9);
            }
            return EncryptSSN(from.ToString());
        }
    }

    /// <summary>
    /// Keeps comments on one physical line. Reading strips only whole Environment.NewLine
    /// sequences, while writing strips every lone \r and \n and turns null into an empty string.
    /// </summary>
    internal class crlfRemover : ConverterBase
    {
        public override object StringToField(string from)
        {
            string fromClean = from.Replace(Environment.NewLine, "");
            return fromClean;
        }

        public override string FieldToString(object from)
        {
            string fromClean;
            if (from == null)
                fromClean = "";
            else
            {
                fromClean = from.ToString();
                fromClean = fromClean.Replace("\r", "").Replace("\n", "");
            }
            return fromClean;
        }
    }

    /// <summary>
    /// Adds 235, writes the sum in uppercase hex padded to 8 digits, and reverses it. For example,
    /// 123456789 becomes 123457024, which is 75BCE00 in hex, 075BCE00 after padding and 00ECB570
    /// after reversing. Non-numeric input makes Convert.ToInt64 throw.
    /// </summary>
    public static string EncryptSSN(string ssn)
    {
        long newSSN = Convert.ToInt64(ssn) + 235;
        string tmpSSN = newSSN.ToString("X");
        tmpSSN = tmpSSN.PadLeft(8, '0');
        char[] charArray = tmpSSN.ToCharArray();
        Array.Reverse(charArray);
        string newSSN2 = new string(charArray);
        return newSSN2;
    }
    /// <summary>
    /// Undoes EncryptSSN step by step: it reverses the text, parses it as hex and subtracts 235.
    /// Continuing the example, 00ECB570 becomes 075BCE00, which parses to 123457024, gives
    /// 123456789 after subtracting, and is left-padded with zeros to nine digits.
    /// </summary>
    public static string DecryptSSN(string ssn)
    {
        char[] charArray = ssn.ToCharArray();
        Array.Reverse(charArray);
        ssn = new string(charArray);
        long origSSN = Convert.ToInt64(ssn, 16) - 235;
        string uSSN = origSSN.ToString();
        uSSN = uSSN.PadLeft(9, '0');
        return uSSN;
    }
}
