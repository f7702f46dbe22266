/*
 * Writes messages at info, error or fatal severity through static methods that all share one
 * log4net logger named "GeneralLogger".
 */
using log4net;

namespace AutoCADControl
{
    public class Logger
    {
        /// <summary>
        /// Fetched once when the class is first used, so every call goes to the same logger
        /// instance.
        /// </summary>
        private static ILog logger = LogManager.GetLogger("GeneralLogger");
        public static void LogInfo(string str)
        {
            logger.Info(str);
        }

        public static void LogError(string str)
        {
            logger.Error(str);
        }

        public static void LogFatal(string str)
        {
            logger.Fatal(str);
        }
    }
}
