/*
 * Turns formula text into a tree of Calculatable nodes, and turns such a tree back into text.
 * ResolveCalculation works in stages: it replaces bracketed groups and function calls with {SFn}
 * tokens, tokenizes string literals, splits the text at the loosest operator and parses each side
 * recursively. Whatever is left becomes a unary node, a token lookup, a constant or an identity.
 * The {SFn} dictionary is shared through the whole recursion, so token numbers stay unique within
 * one parse. ResolveFunction maps a function name to its node and asks the provider list first.
 * BuildCalcTree and BuildCalcTreeBracketise print a finished tree, and IsAggregator searches one.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using Agora.Common.Base;
using Agora.Common.Calculon.Calculations;
using Agora.Common.Calculon.Constants;

namespace Agora.Common.Calculon
{
	/// <summary>
	/// Factory class for entire namespace.
	/// </summary>
	public class Factory
	{
		/// <summary>
		/// Builds a calculation heirarchy into a string.
		/// </summary>
		/// <param name="calc">The formula to build.</param>
		/// <param name="b">The StringBuilder to write into.</param>
		/// <param name="depth">Current depth.</param>
		public static void BuildCalcTree (Calculatable calc, StringBuilder b, int depth) {
			// This is an exact type comparison, so a subclass of CalculationIdentity is printed by
			// its type name rather than by Display. Each line is indented by one tab per depth
			// level.
			if (calc.GetType() == typeof(CalculationIdentity))
				b.AppendLine(new string('\t', depth) + (calc as CalculationIdentity).Display());
			else
				b.AppendLine(new string('\t', depth) + calc.GetType().ToString());

			// Children are written after their parent at depth + 1. An Addition over a and b
			// prints the type name first, then a and b each indented by one more tab.
			for (int i = 0; i < calc.Parameters.Count; i++) {
				BuildCalcTree(calc.Parameters[i], b, depth+1);
			}
		}
		
		/// <summary>
		/// Writes the tree as a fully bracketed infix string. Identities print through Display.
		/// Each operator type found by exact type match prints its symbol: with two operands as (a
		/// + b), and with one operand as a prefix, so Neg over x gives -(x). Brackets, and any type
		/// not listed, get an empty symbol and are printed by their own Display without visiting
		/// their parameters.
		/// </summary>
		public static void BuildCalcTreeBracketise (Calculatable calc, StringBuilder b) {
			if (calc.GetType() == typeof(CalculationIdentity)) {
				// Append Identity.
				b.Append((calc as CalculationIdentity).Display());
				return;
			} else {
				// Insert operator.
				String op = "";

				// Both CalculationAddition and CalculationPlus map to '+', and both
				// CalculationSubtraction and CalculationNeg map to '-'. The parameter count below
				// tells the binary form from the unary one.
				if (calc.GetType() == typeof(Calculations.Boolean.CalculationAnd))
					op = "And";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationEquals))
					op = "=";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationGreaterThan))
					op = ">";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationGreaterThanOrEqualTo))
					op = ">=";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationLessThan))
					op = "<";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationLessThanOrEqualTo))
					op = "<=";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationNot))
					op = "Not";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationNotEquals))
					op = "<>";
				else if (calc.GetType() == typeof(Calculations.Boolean.CalculationOr))
					op = "Or";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationAddition))
					op = "+";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationDivision))
					op = "/";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationMod))
					op = "%";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationMultiplication))
					op = "*";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationNeg))
					op = "-";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationPlus))
					op = "+";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationPower))
					op = "^";
				else if (calc.GetType() == typeof(Calculations.Arithmetic.CalculationSubtraction))
					op = "-";
				else if (calc.GetType() == typeof(Calculations.String.CalculationConcatenation))
					op = "&";
				else if (calc.GetType() == typeof(CalculationBrackets))
					op = "";

				if (op.Length == 0)
					b.Append(calc.Display());
				else {
					switch (calc.Parameters.Count) {
						case 1:
							b.Append(op);
							b.Append("(");
							BuildCalcTreeBracketise(calc.Parameters[0], b);
							b.Append(")");
							break;
						case 2:
							b.Append("(");
							BuildCalcTreeBracketise(calc.Parameters[0], b);
							b.Append(" "+op+" ");
							BuildCalcTreeBracketise(calc.Parameters[1], b);
							b.Append(")");
							break;
						default:
							// A listed operator with zero parameters, or with more than two, ends
							// up here.
							throw new Exception("Unhandled parameter count");
					}
				}
			}
		}

		/// <summary>
		/// Determines whether or not a calculation is an aggregator.
		/// </summary>
		/// <param name="calc">The calculation to check.</param>
		/// <returns>True, if the formula entails aggregates, false if not.</returns>
		public static bool IsAggregator (Calculatable calc) {
			// Depth-first search that returns at the first node whose IsAggregator flag is set. A
			// leaf with no parameters and no flag returns false.
			if (calc.IsAggregator)
				return true;

			for (int i = 0; i < calc.Parameters.Count; i++) {
				if (IsAggregator(calc.Parameters[i]))
					return true;
			}

			return false;
		}

		/// <summary>
		/// Resolves a calculation heirarchy from a formula.
		/// </summary>
		/// <param name="informula">The total formula.</param>
		/// <param name="providers">The ReferenceProviderList to help identify certain elements.</param>
		/// <returns>The calculation heirarchy.</returns>
		public static Calculatable ResolveCalculation (String informula, ReferenceProviderList providers) {
			// Exceptions held by the provider list are cleared only at this top-level entry, not
			// on the recursive calls made during a parse.
			providers.ClearExceptions();
			return ResolveCalculation(informula, providers, null);
		}

		internal static Calculatable ResolveCalculation (String informula, ReferenceProviderList providers, Calculatable sender) {
			// Starts a new token dictionary, so {SFn} numbering begins again at 1 for this
			// formula.
			return ResolveCalculation(informula, new Dictionary<string,Calculatable>(), providers, sender);
		}

		/// <summary>
		/// Shares the caller's token dictionary and passes no sender.
		/// </summary>
		internal static Calculatable ResolveCalculation (String informula, Dictionary<String, Calculatable> subCalculations, ReferenceProviderList providers) {
			return ResolveCalculation(informula, subCalculations, providers, null);
		}

		/// <summary>
		/// Resolves a calculation heirarchy from a formula.
		/// </summary>
		/// <param name="informula">The total formula.</param>
		/// <param name="subCalculations">A dictionary of pre-defined sub-calculations. Used for recursive calling.</param>
		/// <param name="providers">The ReferenceProviderList to help identify certain elements.</param>
		/// <param name="sender">The sender of the formula, to be sent as a parameter in identities.</param>
		/// <returns></returns>
		internal static Calculatable ResolveCalculation (String informula, Dictionary<String, Calculatable> subCalculations, ReferenceProviderList providers, Calculatable sender) {
			// Stays null until one of the stages below builds a node. An operator with an empty
			// side, or one with no case, leaves it null, so the prefix handling at the end takes
			// over.
			Calculatable result = null;

			// Trim the formula.
			String orig = informula.Trim();

			// Work out strings and functions.
			String str = "";
			// First pass: each '(' outside strings and quotes is replaced by an {SFn} token. The
			// scanner is rebuilt on the rewritten text after every replacement.
			StringChanger c = new StringChanger(orig);

			int loc;
			bool isNeg;
			bool isBracket;
			int negToken = 0;
			int bDepth;
			int end;
			String evalE;
			String token;
			Calculations.CalculationBrackets br;

			while (c.FindNext('(')) {
				if (!c.InString && !c.InQuotes) {

					// Determine whether or not this must be resolved as a function.
					loc = 1;
					// isNeg stays true until the backward walk meets a delimiter. isBracket turns
					// false as soon as a name character lies directly before the bracket.
					isNeg = true;
					isBracket = true;

					// Counts name characters backwards from the '('. On a delimiter, loc drops by
					// two and the loop then adds one, which leaves loc equal to the name length.
					// For '1+abs(x)' the walk sees s, b, a, then '+', ending with loc = 3. For
					// '1+(x)' it meets '+' first, so loc = 0 and isBracket stays true.
					for (; c.CanPeekBehind(loc) && isNeg != false; loc++) {
						switch (c.PeekBehind(loc)) {
							case ' ':
							case '-':
							case '+':
							case '*':
							case '/':
							case '=':
							case '>':
							case '<':
							case '%':
							case '^':
							case '&':
							case '(':
							case ')':
								isNeg = false;
								loc -= 2;
								break;
							default:
								isBracket = false;
								break;
						}
					}
					// A name that starts the formula ends the walk with no delimiter, one step past it.
					if (isNeg)
						loc--;

					// Work out the end of the bracket.
					negToken = c.Index;
					// Scans forward from the '(' and counts nesting outside strings and quotes.
					// When the depth reaches zero, Index sits on the matching ')'.
					bDepth = 1;
					while (c.MoveNext()) {
						if (!c.InString && !c.InQuotes) {
							if (c.CurrentChar == '(')
								bDepth++;
							else if (c.CurrentChar == ')')
								bDepth--;
						}

						if (bDepth == 0)
							break;
					}

					// Checked once the scan stops, either at the matching ')' or at the end of the
					// text. A depth of one at the end means only this bracket is open, so the
					// retry uses the untrimmed incoming formula with one ')' added.
					if (c.InString || c.InQuotes) {
						// A string inside the bracket is not terminated.
						throw new Exception("Invalid Function");
					} else if (bDepth == 1) {
						// Bracket does not close. Close it.
						return ResolveCalculation(informula+")", subCalculations, providers, sender);
					} else if (bDepth != 0) {
						// Bracket closes too much.
						throw new Exception("Invalid Function");
					} else {
						end = c.Index;
						// Example: '2*(3+4)' has '(' at 2 and ')' at 6, so evalE is '3+4', token
						// is {SF1}, and orig becomes '2*{SF1}'.
						if (isBracket) {
							// Evaluate as a bracket.
							evalE = orig.Substring(negToken + 1, end - negToken - 1);
							token = "{SF" + (subCalculations.Count + 1) + "}";

							br = new CalculationBrackets(providers);
							// The bracket node is registered before its contents are parsed, so it
							// takes the lower number and any tokens created inside get higher
							// ones. Count + 1 stays unique because the dictionary only grows.
							subCalculations.Add(token, br);
							br.Parameters = new List<Calculatable> (new Calculatable[] { ResolveCalculation(evalE, subCalculations, providers, sender) });
							orig = orig.Substring(0, negToken) + token + orig.Substring(end + 1);
							c = new StringChanger(orig);
							// The scan resumes on the new text at a position computed from the end
							// of the replaced span, shifted by the difference between the removed
							// text and the token.
							c.MoveTo(end + 1 - evalE.Length + token.Length);
						} else {
							// Evaluate as a function.

							// Find out which function this is.
							evalE = orig.Substring(negToken - loc, end - (negToken - loc - 1));
							token = "{SF" + (subCalculations.Count + 1) + "}";
							// The span runs from the first letter of the name to the closing ')'.
							// For 'abs(x)' at the start, negToken = 3, loc = 3 and end = 5 give
							// 'abs(x)'. The argument text is not split here; ResolveFunction hands
							// it to the function node, which is stored under the token.
							subCalculations.Add(token, ResolveFunction(evalE, providers, sender));
							orig = orig.Substring(0, negToken - loc) + token + orig.Substring(end + 1);
							c = new StringChanger(orig);
							c.MoveTo(end + 1 - evalE.Length + token.Length);
						}
					}
				}
			}
			// Once no '(' outside strings remains, a leading '=' is dropped, so '=a+b' and 'a+b'
			// parse alike.
			str = c.ToString();
			if (str.StartsWith("="))
				str = str.Substring(1);

			// Filter out the strings.
			bool inStr = false;
			bool inQuot = false;
			String b = "";
			int j = 0, k = 0;

			// Second pass: rebuilds the text into b with each string literal replaced by an {SFn}
			// token, so operator characters inside literals are not split on below.
			c = new StringChanger(str);
			while (c.MoveNext()) {
				if (c.InString) {
					if (!inStr) j = c.Index;
					inStr = true;
				} else if (c.InQuotes) {
					if (!inQuot) k = c.Index;
					inQuot = true;
				} else {
					// Quoted text that closes before the last character is copied into b
					// unchanged, closing character included. Quoted text that runs to the end of
					// the formula is handled as a string starting at k.
					if (inQuot) {
						inQuot = false;
						if (!c.CanPeekNext) {
							inStr = true;
							j = k;
						} else {
							b += str.Substring(k, (c.Index - k) + 1);
							continue;
						}
					}
					if (inStr) {
						inStr = false;
						// A string that starts at index 0 and closes on the last character is the
						// whole formula, and it becomes a single identity. Otherwise the literal,
						// up to and including the character where the string state ends, is parsed
						// on its own and stored under a token.
						if (!c.CanPeekNext && j == 0) {
							return new Calculations.CalculationIdentity(str, providers, sender);
						} else {
							evalE = str.Substring(j, c.Index - j + 1);
							token = "{SF" + (subCalculations.Count + 1) + "}";
							subCalculations.Add(token, ResolveCalculation(evalE, subCalculations, providers, sender));
							b += token;
							continue;
						}
					} else {
						b += c.CurrentChar;
					}
				}
			}

			if (b != str)
				str = b;

			// Make sure logical operators directly after a sub-formula token are spaced.
			str = str.Replace("}and ", "} and ");
			// The operator pattern below only matches and/or with a space on both sides. These
			// replacements therefore insert a space when a token sits flush against the word, as
			// in '{SF1}and x', and turn the upper-case forms into lower case.
			str = str.Replace("}AND ", "} and ");
			str = str.Replace("}or ", "} or ");
			str = str.Replace("}OR ", "} or ");

			// Chop Up Divisors.

			Match funcMet = null;
			// Matching runs on a lower-cased copy, so 'AND' and 'Or' count, and the match indices
			// are then applied to str. At each position the alternatives are tried in the listed
			// order, so '<=' and '<>' match as one operator rather than '<'. ' !' needs a leading
			// space, and 'and'/'or' need spaces on both sides.
			MatchCollection divs = Regex.Matches(str.ToLower(), @"\+|\-|\*|\/|\^|\%|\&| and |\|| or |\!=|\<>|\<=|\>=|\==|\=|\<|\>| \!");
			bool hasPerformedNegSearch = false;

			if (divs.Count > 0) {
				// Split on the lowest precedence operator found.
				// The rightmost occurrence is used, except for '^', where the leftmost is used.
				if (funcMet == null) {
					// Searching from the right for the loosest operator makes chains
					// left-associative: '8-3-2' splits at the second '-', giving (8-3)-2.
					for (int a = divs.Count - 1; a >= 0; a--)
						if (divs[a].Value == " or ") {
							funcMet = divs[a];
							break;
						}
				}

				if (funcMet == null) {
					for (int a = divs.Count - 1; a >= 0; a--)
						if (divs[a].Value == " and ") {
							funcMet = divs[a];
							break;
						}
				}

				if (funcMet == null) {
					for (int a = divs.Count - 1; a >= 0; a--) {
						if (divs[a].Value == "=" || divs[a].Value == "==" || divs[a].Value == "<>") {
							funcMet = divs[a];
							break;
						}
					}
				}

				if (funcMet == null) {
					for (int a = divs.Count - 1; a >= 0; a--) {
						if (divs[a].Value == "<" || divs[a].Value == "<=" || divs[a].Value == ">" || divs[a].Value == ">=") {
							funcMet = divs[a];
							break;
						}
					}
				}

				if (funcMet == null) {
					for (int a = divs.Count - 1; a >= 0; a--) {
						if (divs[a].Value == "+" || divs[a].Value == "-" || divs[a].Value == "&") {
							// A '+', '-' or '&' counts as binary only if some text other than
							// signs lies to its left. Otherwise it is treated as a sign and the
							// search moves further left. For '-2*3' the only '-' is at index 0, so
							// the flag is set and '*' is chosen, giving (-2)*3.
							if (str.Substring(0, divs[a].Index).Replace("+","").Replace("-","").Trim().Length > 0) {
								funcMet = divs[a];
								break;
							}
							hasPerformedNegSearch = true;
						}
					}
				}

				if (funcMet == null) {
					for (int a = divs.Count - 1; a >= 0; a--) {
						if (divs[a].Value == "*" || divs[a].Value == "/") {
							funcMet = divs[a];
							break;
						}
					}
				}

				if (funcMet == null) {
					for (int a = divs.Count - 1; a >= 0; a--)
						if (divs[a].Value == "%") {
							funcMet = divs[a];
							break;
						}
				}

				if (funcMet == null) {
					// Unlike the other groups, '^' is taken from the left, so '2^3^2' splits into
					// 2 and 3^2 and evaluates right to left.
					for (int a = 0; a < divs.Count; a++)
						if (divs[a].Value == "^") {
							funcMet = divs[a];
							break;
						}
				}

				// If no precedence group matched, the first operator found is used, for example
				// '|' or '!='. This is skipped once a unary sign has been seen, so the text falls
				// through to the prefix handling below.
				if (funcMet == null) {
					if (!hasPerformedNegSearch)
						funcMet = divs[0];
				}
			}

			if (funcMet != null) {
				// Both operands are trimmed. If either is empty, as with '-5' or a trailing
				// operator, no node is built and the whole text goes to the prefix handling below.
				String lhs = str.Substring(0, funcMet.Index).Trim();
				String rhs = str.Substring(funcMet.Index + funcMet.Length).Trim();

				List<Calculatable> parameters = new List<Calculatable>();
				if (rhs.Length > 0) {
					if (lhs.Length > 0) {
						// Both sides are parsed before the operator is matched. If the operator
						// has no case, such as ' !', result stays null and these parsed sides are
						// dropped.
						parameters.Add(ResolveCalculation(lhs, subCalculations, providers, sender));
						parameters.Add(ResolveCalculation(rhs, subCalculations, providers, sender));

						switch (funcMet.Value.Trim()) {
							case "+":
								result = new Calculations.Arithmetic.CalculationAddition(providers);
								break;	
							case "-":
								result = new Calculations.Arithmetic.CalculationSubtraction(providers);
								break;
							case "/":
								result = new Calculations.Arithmetic.CalculationDivision(providers);
								break;
							case "*":
								result = new Calculations.Arithmetic.CalculationMultiplication(providers);
								break;
							case "^":
								// With Excel-style negative powers off, a negated base binds
								// looser than '^': '-2^2' becomes Neg(Power(2, 2)) = -4, and the
								// Neg node's operand is moved under the new Power. With the option
								// on, it stays Power(Neg(2), 2) = 4.
								if (!providers.UseExcelStyleNegPowers && parameters[0].GetType() == typeof(Calculations.Arithmetic.CalculationNeg)) {
									result = new Calculations.Arithmetic.CalculationNeg(providers);
									Calculatable power = new Calculations.Arithmetic.CalculationPower(providers);
									power.Parameters.Add(parameters[0].Parameters[0]);
									power.Parameters.Add(parameters[1]);
									parameters.Clear();
									parameters.Add(power);
								} else {
									result = new Calculations.Arithmetic.CalculationPower(providers);
								}
								break;	
							case "%":
								result = new Calculations.Arithmetic.CalculationMod(providers);
								break;
							case "&":
								result = new Calculations.String.CalculationConcatenation(providers);
								break;
							case "and":
								result = new Calculations.Boolean.CalculationAnd(providers);
								break;
							case "or":
							case "|":
								result = new Calculations.Boolean.CalculationOr(providers);
								break;
							case "==":
							case "=":
								result = new Calculations.Boolean.CalculationEquals(providers);
								break;
							case "<":
								result = new Calculations.Boolean.CalculationLessThan(providers);
								break;
							case "<=":
								result = new Calculations.Boolean.CalculationLessThanOrEqualTo(providers);
								break;
							case ">":
								result = new Calculations.Boolean.CalculationGreaterThan(providers);
								break;
							case ">=":
								result = new Calculations.Boolean.CalculationGreaterThanOrEqualTo(providers);
								break;
							case "!=":
							case "<>":
								result = new Calculations.Boolean.CalculationNotEquals(providers);
								break;
						}

						if (result != null) {
							result.Parameters = parameters;
						}
					}
				}
			}

			if (result == null) {
				// Fallback for text with no usable binary operator. A leading sign or negation
				// recurses on the rest, so '--5' becomes Neg(Neg(5)).
				str = str.Trim();

				// Work out neg and pos.
				if (str.StartsWith("-")) {
					result = new Calculations.Arithmetic.CalculationNeg(providers);
					result.Parameters.Add(ResolveCalculation(str.Substring(1), subCalculations, providers, sender));
				} else if (str.StartsWith("+")) {
					result = new Calculations.Arithmetic.CalculationPlus(providers);
					result.Parameters.Add(ResolveCalculation(str.Substring(1), subCalculations, providers, sender));
				} else if (str.StartsWith("!")) {
					result = new Calculations.Boolean.CalculationNot(providers);
					result.Parameters.Add(ResolveCalculation(str.Substring(1), subCalculations, providers, sender));
				} else if (str.ToLower().StartsWith("not ")) {
					// The word 'not' is matched case-insensitively and must be followed by a
					// space. All four characters 'not ' are cut before recursing.
					result = new Calculations.Boolean.CalculationNot(providers);
					result.Parameters.Add(ResolveCalculation(str.Substring(4), subCalculations, providers, sender));
				} else if (str.StartsWith("{SF")) {
					// SubFunction represents a bracketed formula or a recognised function
					if (subCalculations.ContainsKey(str))
						result = subCalculations[str];
					else
						throw new InvalidFunctionException(informula);
				} else {
					// Try get constant.
					bool wasResolved = false;
					// Constant names are compared in lower case, but an unresolved name keeps its
					// original case when it becomes an identity.
					result = Factory.ResolveConstant(str.ToLower(), providers, ref wasResolved);

					if (!wasResolved) {
						// Identity param.
						result = new CalculationIdentity(str, providers, sender);
					}
				}
			}

			return result;
		}

		/// <summary>
		/// Resolves a constant from a name.
		/// </summary>
		/// <param name="name">The name of the constant.</param>
		/// <param name="providers">The ReferenceProviderList to supply certain identities.</param>
		/// <param name="wasResolved">Set to true, if it was resolved, false if it could not be resolved.</param>
		/// <returns>A Calculatable representing the object.</returns>
		public static Calculatable ResolveConstant (String name, ReferenceProviderList providers, ref bool wasResolved) {
			// Recognizes only the exact names 'pi', 'e' and 'null', which is why callers
			// lower-case first. Any other name sets wasResolved to false and returns null.
			if (name == "pi") {
				wasResolved = true;
				return new ConstantPi();
			} else if (name == "e") {
				wasResolved = true;
				return new ConstantE();
			} else if (name == "null") {
				wasResolved = true;
				return new ConstantNull();
			}

			wasResolved = false;
			return null;
		}

		/// <summary>
		/// Resolves a function with parameters.
		/// </summary>
		/// <param name="function">The function to resolve.</param>
		/// <param name="providers">The ReferenceProviderList to supply certain identities.</param>
		/// <returns></returns>
		public static Calculatable ResolveFunction (String function, ReferenceProviderList providers, Calculatable sender) {
			// Typical: Function(Parameter)
			// Atypical: Function()

			int index = function.IndexOf('(');
			// Everything before the first '(' is the name, lower-cased for matching. expr is the
			// text between that '(' and the final character, which is taken to be the closing ')'.
			// For 'abs(x)', index 3 gives name 'abs' and expr 'x'; for 'now()', expr is empty.
			String name = function.Substring(0,index).Trim().ToLower();
			String expr = function.Substring(index+1,function.Length-2-index);

			if (name.StartsWith("="))
				name = name.Substring(1);

			// Check recognised from external sources.

			bool recognized = false;
			// The provider list is asked first, so a name it recognizes takes precedence over a
			// built-in of the same name.
			Calculatable result = providers.ResolveFunction(name, expr, ref recognized, providers, sender);
			if (recognized)
				return result;

			// Find function.

			switch (name) {
				// VBA Only
				case "vara":
					return null;
				// Date and Time
				case "date":
					// Each case passes the raw argument text and the provider list to the node's
					// constructor.
					return new Functions.DateAndTime.FunctionDate(expr, providers);
				case "day":
					return new Functions.DateAndTime.FunctionDay(expr, providers);
				case "hour":
					return new Functions.DateAndTime.FunctionHour(expr, providers);
				case "minute":
					return new Functions.DateAndTime.FunctionMinute(expr, providers);
				case "month":
					return new Functions.DateAndTime.FunctionMonth(expr, providers);
				case "networkdays":
					return new Functions.DateAndTime.FunctionNetWorkDays(expr, providers);
				case "now":
					return new Functions.DateAndTime.FunctionNow(expr, providers);
				case "second":
					return new Functions.DateAndTime.FunctionSecond(expr, providers);
				case "time":
					return new Functions.DateAndTime.FunctionTime(expr, providers);
				case "today":
					return new Functions.DateAndTime.FunctionToday(expr, providers);
				case "weekday":
					return new Functions.DateAndTime.FunctionWeekDay(expr, providers);
				case "weeknum":
					return new Functions.DateAndTime.FunctionWeekNum(expr, providers);
				case "workday":
					return new Functions.DateAndTime.FunctionWorkDay(expr, providers);
				case "year":
					return new Functions.DateAndTime.FunctionYear(expr, providers);

				// Information
				case "error.type":
					return new Functions.Information.FunctionErrorType(expr, providers);
				case "isblank":
					return new Functions.Information.FunctionIsBlank(expr, providers);
				case "iserr":
					return new Functions.Information.FunctionIsErr(expr, providers);
				case "iserror":
					return new Functions.Information.FunctionIsError(expr, providers);
				case "iseven":
					return new Functions.Information.FunctionIsEven(expr, providers);
				case "isna":
					return new Functions.Information.FunctionIsNA(expr, providers);
				case "islogical":
					return new Functions.Information.FunctionIsLogical(expr, providers);
				case "isnontext":
					return new Functions.Information.FunctionIsNonText(expr, providers);
				case "isnumber":
					return new Functions.Information.FunctionIsNumber(expr, providers);
				case "isodd":
					return new Functions.Information.FunctionIsOdd(expr, providers);
				case "isref":
					return new Functions.Information.FunctionIsReference(expr, providers);
				case "istext":
					return new Functions.Information.FunctionIsText(expr, providers);
				case "n":
					return new Functions.Information.FunctionN(expr, providers);
				case "na":
					return new Functions.Information.FunctionNA(expr, providers);
				case "type":
					return new Functions.Information.FunctionType(expr, providers);

				// Logical
				case "if":
				// Several cases are aliases that share one node type, for example 'if' and 'iif',
				// or 'rand' and 'random'.
				case "iif":
					return new Functions.Logical.FunctionIf(expr, providers);
				case "or":
					return new Functions.Logical.FunctionOr(expr, providers);
				case "and":
					return new Functions.Logical.FunctionAnd(expr, providers);
				case "not":
					return new Functions.Logical.FunctionNot(expr, providers);
				case "true":
					return new Functions.Logical.FunctionTrue(expr, providers);
				case "false":
					return new Functions.Logical.FunctionFalse(expr, providers);

				// Lookup and Reference
				case "hlookup":
					return new Functions.LookupAndReference.FunctionHLookup(expr, providers);
				case "vlookup":
					return new Functions.LookupAndReference.FunctionVLookup(expr, providers);

				// Maths and Trig
				case "sum":
					return new Functions.MathAndTrig.FunctionSum(expr, providers);
				case "abs":
					return new Functions.MathAndTrig.FunctionAbs(expr, providers);
				case "random":
				case "rand":
					return new Functions.MathAndTrig.FunctionRandom(expr, providers);
				case "cos":
					return new Functions.MathAndTrig.FunctionCos(expr, providers);
				case "sin":
					return new Functions.MathAndTrig.FunctionSin(expr, providers);
				case "tan":
					return new Functions.MathAndTrig.FunctionTan(expr, providers);
				case "acos":
					return new Functions.MathAndTrig.FunctionAcos(expr, providers);
				case "asin":
					return new Functions.MathAndTrig.FunctionAsin(expr, providers);
				case "atan":
					return new Functions.MathAndTrig.FunctionAtan(expr, providers);
				case "atan2":
					return new Functions.MathAndTrig.FunctionAtan2(expr, providers);
				case "cosh":
					return new Functions.MathAndTrig.FunctionCosh(expr, providers);
				case "sinh":
					return new Functions.MathAndTrig.FunctionSinh(expr, providers);
				case "subtotal":
					return new Functions.MathAndTrig.FunctionSubtotal(expr, providers);
				case "tanh":
					return new Functions.MathAndTrig.FunctionTanh(expr, providers);
				// These cases match 'pi()' and 'e()' written with brackets; bare 'pi' and 'e' go
				// through ResolveConstant instead.
				case "pi":
					return new Functions.MathAndTrig.FunctionPi(expr, providers);
				case "degrees":
					return new Functions.MathAndTrig.FunctionDegrees(expr, providers);
				case "radians":
					return new Functions.MathAndTrig.FunctionRadians(expr, providers);
				case "e":
					return new Functions.MathAndTrig.FunctionE(expr, providers);
				case "product":
					return new Functions.MathAndTrig.FunctionProduct(expr, providers);
				case "odd":
					return new Functions.MathAndTrig.FunctionOdd(expr, providers);
				case "even":
					return new Functions.MathAndTrig.FunctionEven(expr, providers);
				case "ceiling":
					return new Functions.MathAndTrig.FunctionCeiling(expr, providers);
				case "floor":
					return new Functions.MathAndTrig.FunctionFloor(expr, providers);
				case "fact":
				case "factorial":
					return new Functions.MathAndTrig.FunctionFactorial(expr, providers);

				// Miscellaneous
				case "reflect":
					return new Functions.Miscellaneous.FunctionReflect(expr, providers);

				// Statistical
				case "ave":
				case "average":
					return new Functions.Statistical.FunctionAverage(expr, providers);
				case "correl":
					return new Functions.Statistical.FunctionCorrel(expr, providers);
				case "count":
					return new Functions.Statistical.FunctionCount(expr, providers);
				case "counta":
					return new Functions.Statistical.FunctionCountA(expr, providers);
				case "covar":
					return new Functions.Statistical.FunctionCoVar(expr, providers);
				case "max":
				case "maximum":
					return new Functions.Statistical.FunctionMax(expr, providers);
				case "min":
				case "minimum":
					return new Functions.Statistical.FunctionMin(expr, providers);
				case "maxa":
					return new Functions.Statistical.FunctionMaxA(expr, providers);
				case "mina":
					return new Functions.Statistical.FunctionMinA(expr, providers);
				case "var":
					return new Functions.Statistical.FunctionVar(expr, providers);
				case "varp":
					return new Functions.Statistical.FunctionVarP(expr, providers);
				case "stdev":
					return new Functions.Statistical.FunctionStDev(expr, providers);
				case "stdevp":
					return new Functions.Statistical.FunctionStDevP(expr, providers);

				// SQL Style functions.
				case "datediff":
					return new Functions.SqlStyle.FunctionDateDiff(expr, providers);
				case "distinctcount":
					return new Functions.SqlStyle.FunctionDistinctCount(expr, providers);
				case "distinctaverage":
					return new Functions.SqlStyle.FunctionDistinctAverage(expr, providers);
				case "distinctsum":
					return new Functions.SqlStyle.FunctionDistinctSum(expr, providers);
				
				// Text
				case "char":
					return new Functions.Text.FunctionChar(expr, providers);
				case "clean":
					return new Functions.Text.FunctionClean(expr, providers);
				case "code":
					return new Functions.Text.FunctionCode(expr, providers);
				case "concatenate":
					return new Functions.Text.FunctionConcatenate(expr, providers);
				case "dollar":
					return new Functions.Text.FunctionDollar(expr, providers);
				case "exact":
					return new Functions.Text.FunctionExact(expr, providers);
				case "find":
					return new Functions.Text.FunctionFind(expr, providers);
				case "findb":
					return new Functions.Text.FunctionFindB(expr, providers);
				case "fixed":
					return new Functions.Text.FunctionFixed(expr, providers);
				case "left":
					return new Functions.Text.FunctionLeft(expr, providers);
				case "leftb":
					return new Functions.Text.FunctionLeftB(expr, providers);
				case "len":
					return new Functions.Text.FunctionLen(expr, providers);
				case "lenb":
					return new Functions.Text.FunctionLenB(expr, providers);
				case "lower":
					return new Functions.Text.FunctionLower(expr, providers);
				case "mid":
				case "substr":
				case "substring":
					// The mid aliases also pass the upper-cased name, so the node receives
					// whichever of the three spellings appeared.
					return new Functions.Text.FunctionMid(expr, providers, name.ToUpper());
				case "midb":
					return new Functions.Text.FunctionMidB(expr, providers);
				case "proper":
					return new Functions.Text.FunctionProper(expr, providers);
				case "replace":
					return new Functions.Text.FunctionReplace(expr, providers);
				case "replaceb":
					return new Functions.Text.FunctionReplaceB(expr, providers);
				case "rept":
					return new Functions.Text.FunctionRept(expr, providers);
				case "right":
					return new Functions.Text.FunctionRight(expr, providers);
				case "rightb":
					return new Functions.Text.FunctionRightB(expr, providers);
				case "search":
					return new Functions.Text.FunctionSearch(expr, providers);
				case "searchb":
					return new Functions.Text.FunctionSearchB(expr, providers);
				case "substitute":
					return new Functions.Text.FunctionSubstitute(expr, providers);
				case "t":
					return new Functions.Text.FunctionT(expr, providers);
				case "text":
					return new Functions.Text.FunctionText(expr, providers);
				case "trim":
					return new Functions.Text.FunctionTrim(expr, providers);
				case "upper":
					return new Functions.Text.FunctionUpper(expr, providers);
				case "value":
					return new Functions.Text.FunctionValue(expr, providers);

				default:
					// An unrecognized name throws UnknownFunctionException carrying the name and
					// the argument text. No handler in ResolveCalculation catches it, so it
					// propagates to the caller.
					throw new UnknownFunctionException(name, expr);
			}
		}

		/// <summary>
		/// Converts a data type to the appropriate identity.
		/// </summary>
		/// <param name="o"></param>
		/// <returns></returns>
		public static Identities ConvertDataTypeToIdentities (Object o) {
			// Matches the exact runtime type, so only decimal maps to Number, while int or double
			// give Unknown. A null argument throws, since GetType is called on it.
			if (o.GetType() == typeof(decimal))
				return Identities.Number;
			else if (o.GetType() == typeof(string))
				return Identities.String;
			else if (o.GetType() == typeof(bool))
				return Identities.Boolean;
			else if (o.GetType() == typeof(DateTime))
				return Identities.Date;
			else return Identities.Unknown;
		}
	}
}
