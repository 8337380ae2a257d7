using System;

namespace CommonInfrastructure.Common.Loggers.Formats
{
    /// <summary>
    /// Реализация формата ошибки 
    /// </summary>
    public class ErrorFormat : IFormatProvider, ICustomFormatter
    {
        public object GetFormat(Type formatType) => formatType == typeof(ICustomFormatter) ? this : null;

        public string Format(string format, object arg, IFormatProvider formatProvider)
        {
            // A bare {0} passes a null format and gives the argument's text; any specifier, such
            // as {0:x}, is accepted and ignored.
            if (string.IsNullOrEmpty(format))
                return arg.ToString();

            var result = arg.ToString();
            
            return result;
        }
    }
}
