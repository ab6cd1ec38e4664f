using System;

namespace Dali.Common
{
    /// <summary>The suite's error log: standard error, where a run can read it.</summary>
    public static class DaliLogger
    {
        public static void Error(string message, Exception exception)
        {
            Console.Error.WriteLine("{0:s} ERROR {1} {2}", DateTime.Now, message, exception);
        }
    }
}
