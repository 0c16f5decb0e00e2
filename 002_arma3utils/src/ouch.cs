/*
 * Reports a caught exception on the console under a dark red background, showing the throwing
 * method's name and the message.
 */
using System;

namespace arma3_utils
{
    class ouch
    {
        internal static void showException(Exception e)
        {
            ConsoleColor defaultColor = Console.BackgroundColor;

            Console.BackgroundColor = ConsoleColor.DarkRed;
            Console.WriteLine("Ouch! Something is going wrong here!");
            Console.WriteLine("Type: " + e.TargetSite.Name);
            Console.WriteLine("Message: " + e.Message);
            // Puts back the colour saved above so later output looks normal.
            Console.BackgroundColor = defaultColor;
        }
    }
}
