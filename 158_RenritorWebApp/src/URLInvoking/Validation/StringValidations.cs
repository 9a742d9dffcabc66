/*
 * Provides string predicates for checking URL parameters. There are parse tests for double, long
 * and bool, and a delegate type for such tests. Two combinators apply a test to each item of a
 * delimited list or allow an empty value. Any exception during a check becomes false.
 */
namespace Renritor.Web.App.URLInvoking.Validation
{
    /// <summary>
    /// StringValidations
    /// 用于验证字符串是否符合一定的条件
    /// </summary>
    public class StringValidations
    {
        /// <summary>
        /// 检查是否为Double类型
        /// </summary>
        /// <param name="str">需要检查的字符串</param>
        /// <returns>是否是Double类型</returns>
        public static bool IsDouble(string str)
        {
            try
            {
                // Parses with the current culture; null or malformed input throws and is reported
                // as false.
                double.Parse(str);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// 检查是否为数字
        /// </summary>
        /// <param name="str">需要检查的字符串</param>
        /// <returns>是否是Long类型</returns>
        public static bool IsLong(string str)
        {
            try
            {
                // Values outside the long range throw OverflowException, so they also count as
                // false.
                long.Parse(str);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// 检查是否为布尔类型
        /// </summary>
        /// <param name="str">需要检查的字符串</param>
        /// <returns>是否是布尔类型</returns>
        public static bool IsBool(string str)
        {
            try
            {
                // ReSharper disable ReturnValueOfPureMethodIsNotUsed
                bool.Parse(str);
                // ReSharper restore ReturnValueOfPureMethodIsNotUsed
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// IsStringValid
        /// </summary>
        /// <param name="str">字符字符</param>
        /// <returns>布尔值</returns>
        public delegate bool IsStringValid(string str);

        /// <summary>
        /// 检查是否为用指定字符分割的列表，并且列表中的每个字项都满足一定的条件
        /// </summary>
        /// <param name="str">需要检查的字符串</param>
        /// <param name="splitChar">使用的分割字符</param>
        /// <param name="validateDelegate">验证字符串是否合法的委托</param>
        /// <returns>检查结果</returns>
        public static bool IsList(string str, char splitChar, IsStringValid validateDelegate)
        {
            try
            {
                // Split keeps empty segments and gives one empty item for an empty string, and
                // each item goes to the delegate. "1,,2" with IsLong fails on the empty item, and
                // "1,2,x" fails at "x". A null str throws inside the try and yields false.
                string[] str2 = str.Split(splitChar);
                foreach (string s in str2)
                {
                    if (!validateDelegate(s))
                    {
                        return false;
                    }
                }

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// 检查是否为空（可选）或者符合某个规则的字符串
        /// </summary>
        /// <param name="str">需要检查的字符串</param>
        /// <param name="validateDelegate">验证字符串是否合法的委托</param>
        /// <returns>检查结果</returns>
        public static bool IsEmptyOrValid(string str, IsStringValid validateDelegate)
        {
            // Empty input passes without calling the delegate, which makes the value optional.
            if (string.IsNullOrEmpty(str))
            {
                return true;
            }

            return validateDelegate(str);
        }
    }
}
