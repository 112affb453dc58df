using System;

namespace PridaDex
{
    // The option sets that FlagsSettings switches one flag of at a time.
    [Flags]
    public enum ShowOption
    {
    }

    [Flags]
    public enum CommonSendOptions
    {
    }

    [Flags]
    public enum ExceptionDialogOptions
    {
    }

    [Flags]
    public enum LogOptions
    {
    }
}
