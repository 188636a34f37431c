using System;
using System.Collections.Generic;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.CommandLine
{
    /// <summary>
    /// Switches and positional arguments are registered first. Process then matches the raw args
    /// against them and throws InvalidCommandLineArgumentsException on any mismatch.
    /// </summary>
    public class CommandLine
    {
        private string[] _args;
        private readonly List<Switch> _switches = new List<Switch>();
        private readonly List<PositionalArgument> _positionalArguments = new List<PositionalArgument>();
        /// <summary>
        /// Any argument that starts with '-' or '/' is a switch. A value that starts with either
        /// character is positional only if it begins with a double quote, which
        /// RemoveSpecialCharacters strips.
        /// </summary>
        private static string s_switchPrefix = new string(new char[] { '-', '/' });
        private static ISSLog log = new SSLog(typeof(CommandLine));

        /// <summary>
        /// init with commmandline arguments
        /// </summary>
        /// <exception cref="ArgumentException">Thrown when the arg is not specified.</exception>
        /// <param name="args">a list of arguments</param>
        public CommandLine(string[] args)
        {
            ArgumentHelper.CheckNotNull("args", args);

            _args = args;
        }

        public void AddSwitch(Switch mSwitch)
        {
            // Keys are compared exactly and case-sensitively.
            if (!IsSwitchExisted(mSwitch))
                _switches.Add(mSwitch);
            else
                throw new Exception("Duplicate switch added!");
        }

        public void AddPostionalArgument(PositionalArgument argument)
        {
            _positionalArguments.Add(argument);
        }

        /// <exception cref="InvalidCommandLineArgumentsException">Thrown when invalid arguments are provided.</exception>
        public bool Process()
        {
            // Counts the positional arguments filled so far. They are filled in registration
            // order.
            int argIndex = 0;
            for (int i = 0; i < _args.Length; i++)
            {
                string arg = _args[i];

                if (IsArgumentSwitch(arg))
                {
                    // A bare "-" or "/" is rejected.
                    if (arg.Length <= 1)
                    {
                        log.Debug("Invalid commandline argument:empty switch");
                        throw new InvalidCommandLineArgumentsException();
                    }

                    //remove the prefix '-'
                    string argKey = arg.Substring(1);

                    // A switch that is already marked present does not match again, so repeating a
                    // switch throws.
                    Switch mSwitch = GetMatchedSwitch(argKey);
                    if (mSwitch == null)
                    {
                        log.Debug("Invalid commandline argument:no matching key or multiple matching key");
                        throw new InvalidCommandLineArgumentsException();
                    }

                    mSwitch.IsPresent = true;

                    int valueIndex = i + 1;
                    // A value switch always takes the next arg, even one that looks like a switch.
                    // For example, "-o -x" sets o's Value to "-x". Incrementing i keeps that value
                    // from being processed again.
                    if (mSwitch is ValueSwitch)
                    {
                        if (valueIndex >= _args.Length)
                        {
                            log.Debug("Invalid commandline argument:no value is assigned to value switch");
                            throw new InvalidCommandLineArgumentsException();
                        }
                        else
                        {
                            ((ValueSwitch)mSwitch).Value = RemoveSpecialCharacters(_args[++i]);//increment i
                        }
                    }
                }
                else
                {
                    if (argIndex < _positionalArguments.Count)
                    {
                        PositionalArgument pArgument = _positionalArguments[argIndex];
                        pArgument.Value = RemoveSpecialCharacters(arg);
                        pArgument.IsPresent = true;
                        argIndex++;
                    }
                    else
                    {
                        log.Debug("Invalid commandline argument:there are more positinal arguments than registered");
                        throw new InvalidCommandLineArgumentsException();
                    }
                }
            }

            //Only test none-empty situation since empty args is required for some existing console APP
            if (_args.Length > 0)
            {
                //only optional arguments
                if (!(argIndex == _positionalArguments.Count))
                {
                    // This point is reached only when args were given and not every positional was
                    // filled. A mandatory positional fails here, and so does a partial fill of
                    // optional ones, so optional positionals are all or none. Empty args skip this
                    // check entirely.
                    foreach (PositionalArgument argument in _positionalArguments)
                    {
                        if (argument.IsMandatory)
                        {
                            log.Debug("Invalid commandline argument:there are positinal arguments not provided.");
                            throw new InvalidCommandLineArgumentsException();
                        }
                    }

                    if (argIndex > 0)
                    {
                        log.Debug("Invalid commandline argument:there are positinal arguments not provided.");
                        throw new InvalidCommandLineArgumentsException();
                    }
                }
            }

            // Failures always throw, so the result is always true.
            return true;
        }

        /// <summary>
        /// Switches come first, then positionals, each in registration order.
        /// </summary>
        public List<CommandLineArgument> GetArguments()
        {
            List<CommandLineArgument> arguments = new List<CommandLineArgument>();

            foreach (Switch swtch in _switches)
            {
                arguments.Add(swtch);
            }

            foreach (PositionalArgument posArgument in _positionalArguments)
            {
                arguments.Add(posArgument);
            }

            return arguments;
        }

        /// <summary>
        /// Find matched switch. A single unprocessed switch whose key equals the input is preferred;
        /// otherwise a single unprocessed switch whose key starts with the input is used.
        /// e.g. 
        /// A switch registed as aabbcc, when user input 'a' it could be matched to 'aabbcc'.
        /// If no switch or more than one switch matches, nothing is returned.
        /// </summary>
        /// <param name="key">the switch key enter by the user</param>
        /// <returns>the matched switch, or <code>null</code></returns>
        private Switch GetMatchedSwitch(string key)
        {
            Switch matchedSwitch = null;

            Switch extraSwitch = null;

            int equalLength = 0;
            int extraLength = 0;

            foreach (Switch swtch in _switches)
            {
                if (swtch.Key == key)
                {
                    matchedSwitch = swtch;
                    equalLength++;
                }
                else if (swtch.Key.StartsWith(key))
                {
                    extraSwitch = swtch;
                    extraLength++;
                }
            }

            // For example, with switches "out" and "output", the input "out" picks "out". Once
            // "out" is present, the same input falls through to "output" as the single prefix
            // match. The input "ou" matches two prefixes and gives null.
            bool isSwitchFound = equalLength == 1 && !matchedSwitch.IsPresent;

            bool hasExtraMatchingSwitch = !isSwitchFound && extraLength == 1 && !extraSwitch.IsPresent;

            if (isSwitchFound)
                return matchedSwitch;
            else if (hasExtraMatchingSwitch)
                return extraSwitch;
            else
                return null;
        }

        /// <summary>
        /// check if the arg is begins with one of the switch prefix character
        /// </summary>
        /// <param name="arg">argument in string</param>
        /// <returns><code>true</code> if it is.</returns>
        private bool IsArgumentSwitch(string arg)
        {
            if (string.IsNullOrEmpty(arg))
            {
                return false;
            }

            char firstChar = arg[0];

            // Only the first character decides.
            return s_switchPrefix.IndexOf(firstChar) >= 0;
        }

        private bool IsSwitchExisted(Switch mSwitch)
        {
            foreach (Switch swtch in _switches)
            {
                if (mSwitch.Key == swtch.Key)
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Remove the double quote at the beginning and end of an string.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private string RemoveSpecialCharacters(string value)
        {
            // At most one quote is removed from each end, and each end is checked on its own. For
            // example, "\"abc" becomes "abc". Inner quotes are kept.
            if (!string.IsNullOrEmpty(value))
            {
                if (value[0] == '\"')
                    value = value.Substring(1);

                if (value[value.Length - 1] == '\"')
                    value = value.Substring(0, value.Length - 1);
            }

            return value;
        }
    }
}
