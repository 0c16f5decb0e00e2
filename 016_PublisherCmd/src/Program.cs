/*
 * Console entry point that runs a single "update" of a Steam Workshop item and maps every outcome
 * to a process exit code. Main validates the verb, parses global and update options with
 * CommandLineParser and resolves the change note. It prints the banner and summary unless
 * suppressed, then blocks on NonInteractivePublisher's init and publish tasks. A bad verb gives 1,
 * parse errors give 2 plus help text, and Steam init failures give 16 to 19. Publish failures take
 * a code from HandlePublishingException, and other escaping exceptions go through Die.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Publisher;
using PublisherCmd.CLFx;

namespace PublisherCmd
{
    class Program
    {
        static int Main(string[] args)
        {
            try
            {
                var parser = new CommandLineParser(args);
                parser.RegisterVerb("update");

                try
                {
                    // Only the side effect matters here. An unregistered first argument throws; an
                    // empty list returns null and continues, and parsing then fails on required
                    // parameters.
                    parser.GetVerb(); // Validate verbs
                }
                catch (Exception)
                {
                    // An unknown verb exits with 1 without printing anything.
                    return 1; // Don't die
                }

                GlobalArgs globalArgs;
                UpdateCommandArgs updateCommandArgs;

                try
                {
                    // Global options are parsed from the full list, so the verb itself becomes a
                    // valueless key. Only the update options skip the verb.
                    globalArgs = parser.Parse<GlobalArgs>(args);
                    updateCommandArgs = parser.Parse<UpdateCommandArgs>(args.Skip(1).ToArray());
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex.Message);

                    PrintHelp();

                    return 2;
                }

                var id = updateCommandArgs.Id;
                var path = updateCommandArgs.Path;
                var hideLogo = globalArgs.NoLogo;
                var hideSummary = globalArgs.NoSummary;

                PrintLogo(hideLogo);

                // May throw TerminalErrorException, which the outer catch passes to Die with that
                // exception's exit code.
                var changeNote = LoadChangeNoteFromFilePossibly(updateCommandArgs);

                PrintSummary(hideSummary, id, path, changeNote);

                NonInteractivePublisher publisher = new NonInteractivePublisher();

                Console.WriteLine("Initializing Steam...");

                // Blocks synchronously on the async init. Result and Wait wrap task failures in
                // AggregateException.
                var status = publisher.InitializeAsync().Result;
                var exitCode = HandleSteamInit(status);
                // A non-null code means Steam did not initialize, so publishing is not attempted.
                if (exitCode != null) return exitCode.Value;

                Console.WriteLine();
                Console.WriteLine("Publishing...");

                try
                {
                    publisher.PublishAsync(id, changeNote, path).Wait();
                    Console.WriteLine("Workshop Item {0} was sucessfully updated.", id);

                }
                catch (Exception ex)
                {
                    // Exceptions from Wait arrive as AggregateException, and
                    // HandlePublishingException unwraps them to choose the exit code.
                    return HandlePublishingException(ex);
                }
                Console.WriteLine("Done.");

                return 0;
            }
            catch (TerminalErrorException ex)
            {
                return Die(ex.Message, ex.ExitCode);
            }
            catch (Exception ex)
            {
                return Die(ex.Message, ProgramExitCode.FatalError);
            }
        }

        private static string LoadChangeNoteFromFilePossibly(UpdateCommandArgs updateArgs)
        {
            // The file is read only when the inline note has no text and the file exists. A
            // non-blank /changeNote wins, and a missing file falls through to the inline value,
            // which may be blank.
            if (string.IsNullOrWhiteSpace(updateArgs.ChangeNote) && File.Exists(updateArgs.ChangeFile))
            {
                try
                {
                    var fileContent = File.ReadAllText(updateArgs.ChangeFile);
                    if (string.IsNullOrWhiteSpace(fileContent))
                    {
                        throw new TerminalErrorException(
                            string.Format("Change note loaded from '{0}' is empty.", updateArgs.ChangeFile),
                            ProgramExitCode.EmptyChangeNote);
                    }

                    return fileContent;
                }
                catch (TerminalErrorException)
                {
                    // Rethrown unchanged so the empty-note error keeps its own exit code instead
                    // of being rewrapped by the general catch below.
                    throw;
                }
                    
                catch (Exception ex)
                {
                    // Any other read failure, such as denied access or an IO error, becomes a
                    // terminal error with ChangeNoteFileUnableToAccess and the original message
                    // appended.
                    throw new TerminalErrorException(
                        string.Format("Change load change note from file '{0}':\n{1}", updateArgs.ChangeFile, ex.Message),
                        ProgramExitCode.ChangeNoteFileUnableToAccess);
                }
            }

            return updateArgs.ChangeNote;
        }

        /// <summary>
        /// Every error is printed, but the exit code comes from the first one that maps to a code.
        /// A TerminalErrorException gives its own ExitCode, and a Steam failure anywhere in the
        /// inner chain gives 512 plus its Steam error code, e.g. 512 + 9 = 521. If neither occurs,
        /// the result is 100.
        /// </summary>
        private static int HandlePublishingException(Exception ex)
        {
            var errors = new List<Exception>();
            if (ex is AggregateException)
            {
                // Flatten lifts exceptions out of nested AggregateExceptions so each original
                // failure is examined on its own.
                errors.AddRange(((AggregateException) ex).Flatten().InnerExceptions);
            }
            else
            {
                errors.Add(ex);
            }

            Console.ForegroundColor = ConsoleColor.Red;
            Console.Error.WriteLine("Errors occured while publishing: ");

            int? statusCode = null;
            foreach (var e in errors)
            {
                if (e is TerminalErrorException)
                {
                    var termError = (TerminalErrorException)e;
                    Console.Error.WriteLine("! " + termError.Message);

                    if (!statusCode.HasValue)
                    {
                        statusCode = (int) termError.ExitCode;
                    }
                    continue;
                }

                var steam =  e.FindInnerRecursive<SteamAsyncOperationFailedException>();
                if (steam != null)
                {
                    Console.Error.WriteLine("! " + steam.Message);

                    if (!statusCode.HasValue)
                    {
                        statusCode = 512 + steam.SteamErrorCode;
                    }
                    continue;
                }

                Console.Error.WriteLine("! " + e.Message);

            }
            Console.ResetColor();
            return statusCode ?? 100;
        }

        /// <summary>
        /// Returns null on success so Main can continue. Otherwise it returns a fixed code: 17 when
        /// Steam is not running, 18 when offline, 19 when init failed and 16 for any other status.
        /// </summary>
        private static int? HandleSteamInit(SteamInitStatus status)
        {
            if (status != SteamInitStatus.Success)
            {
                // Red is set only for failures, and ResetColor afterwards restores the default
                // either way.
                Console.ForegroundColor = ConsoleColor.Red;

            }
            Console.WriteLine("Steam initialized. Result: {0}", status);
            Console.ResetColor();

            if (status != SteamInitStatus.Success)
            {
                switch (status)
                {
                    case SteamInitStatus.SteamIsNotRunning:
                        return 17;
                        
                    case SteamInitStatus.SteamIsOffline:
                        return 18;
                        
                    case SteamInitStatus.SteamInitializationFailed:
                        return 19;
                     
                    default:
                        return 16;
                }
            }
            return null;
        }

        private static void PrintSummary(bool hideSummary, ulong id, string path, string changeNote)
        {
            if (!hideSummary)
            {
                Console.WriteLine("Parameters:");
                Console.WriteLine("- Published File Id: {0}", id);
                Console.WriteLine("- Path:              {0}", path);
                // CRLF is turned into LF first so each line break becomes one "||" rather than
                // two, keeping the note on one summary line; e.g. "a\r\nb" prints as "a||b".
                Console.WriteLine("- Change note:       {0}", changeNote.Replace("\r\n", "\n").Replace("\n", "||"));
                Console.WriteLine();
            }
        }

        private static void PrintLogo(bool hideLogo)
        {
            if (!hideLogo)
            {
                Console.WriteLine("==========================================");
                Console.WriteLine("= Arma 3 Publisher");
                Console.WriteLine("= (c) 2016 Selrovel Interactive a.s.");
                Console.WriteLine("= version: {0}", typeof(Program).Assembly.GetName().Version);
                Console.WriteLine("==========================================");
                
                Console.WriteLine();
            }
        }

        /// <summary>
        /// Environment.Exit ends the process, so the color is restored before it and the return
        /// statement only satisfies the int signature.
        /// </summary>
        private static int Die(string msg, ProgramExitCode exitCode)
        {
            var prevColor = Console.ForegroundColor;
            Console.ForegroundColor = ConsoleColor.Red;
            Console.Error.WriteLine(msg);
            Console.ForegroundColor = prevColor;
            Environment.Exit((int)exitCode);
            return (int)exitCode;
        }

        /// <summary>
        /// Called after a parse failure. Braces are doubled in the format string so they print
        /// literally around the change-note alternatives.
        /// </summary>
        private static void PrintHelp()
        {
            Console.WriteLine();
            Console.WriteLine("SYNTAX:");
            Console.WriteLine("{0} update /id:<workshop id> {{/changeNote:<change note>|/changeNoteFile:<path to a text file>}} /path:<folder with mod content> [/nologo] [/nosummary]"
                , typeof (Program).Assembly.GetName().Name);
            Console.WriteLine();

            Console.WriteLine("PARAMETERS:");
            Console.WriteLine("/id             - Id of the workshop item to update (required).");
            Console.WriteLine("/changeNote     - Text describing the update (required).");
            Console.WriteLine("/changeNoteFile - Path to a file with change note (required).");
            Console.WriteLine("/path           - Path to the folder with new mod content (required).");
            Console.WriteLine("/nologo         - Suppresses display of the sign-on banner.");
            Console.WriteLine("/nosummary      - Suppresses display of the parameter summary.");


            Console.WriteLine();
            Console.WriteLine("RESULT: ");
            Console.WriteLine("Zero means the operation has completed successfully, non-zero value means something went wrong. Please consult the documentation for the error codes.");
        }
    }
}
