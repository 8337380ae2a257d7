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
            // A bare {0} passes a null format and throws; any specifier, such as {0:x}, is
            // accepted and ignored.
            if (string.IsNullOrEmpty(format))
                throw new ArgumentNullException(nameof(format));

            var result = arg.ToString();
            
            return result;
        }
    }
}
