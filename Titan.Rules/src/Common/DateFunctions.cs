/*
 * Date helpers that read the local clock on each call, plus DateValue, which parses a string and
 * turns its day, month and year into a serial day count, dropping any time of day.
 */
namespace Titan.Rules.Common;

using System;

public static class DateFunctions
{
    public static DateTime Now()
    {
        return DateTime.Now;
    }

    public static DateTime Today()
    {
        return DateTime.Today;
    }

    public static double Day()
    {
        return DateTime.Now.Day;
    }

    public static double Year()
    {
        return DateTime.Now.Year;
    }

    public static double Month()
    {
        return DateTime.Now.Month;
    }

    public static DateTime Date()
    {
        return DateTime.Now.Date;
    }

    public static double DateValue(string dateString)
    {
        if (DateTime.TryParse(dateString, out DateTime date))
        {
            return GetDateValue(date.Day, date.Month, date.Year);
        }

        // Unparseable input yields -1 rather than an exception; DateTime.TryParse here uses the
        // current culture.
        return -1;
    }

    private static double GetDateValue(int nDay, int nMonth, int nYear)
    {
        if (nDay == 29 && nMonth == 2 && nYear == 1900) // Bug Compat, EXCEL returns day of week on 2/28/1900 as 3
            return 60;
        long n1;
        // Integer day-count arithmetic in which C# division truncates toward zero, so (nMonth -
        // 14) / 12 is -1 for January and February and 0 otherwise. Worked: 1900-01-01 gives 2 here
        // and 1 after the step below, while 1900-03-01 gives 61.
        n1 = (1461L * (nYear + 4800 + (nMonth - 14) / 12)) / 4 + (367 * (nMonth - 2 - 12 * ((nMonth - 14) / 12))) / 12 - (3 * ((nYear + 4900 + (nMonth - 14) / 12) / 100)) / 4 + nDay - 2415019 - 32075;
        // Because Excel is wrong (it thinks 1900 is a leap year and it is not)
        if (n1 < 60)
            --n1;
        return (int)n1;
    }
}
