using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    class FormulaFactory
    {
        public static int FunctionArgCount(XLFunctions function)
        {
            switch (function)
            {
                case XLFunctions.NA:      ///   0 NA 0 ... 0 V   Vtype
                case XLFunctions.PI:      ///   0 PI 0 ... 0 V   Vtype
                case XLFunctions.TRUE:     ///   0 TRUE 0 ...0 V  Vtype
                case XLFunctions.FALSE:     ///   0 FALSE 0 ...0 V Vtype
                case XLFunctions.NOW:     /// 116 NOW 0 ...0 V   Vtype
                case XLFunctions.TODAY:   /// 221 TODAY 0 ...0 V Vtype
                case XLFunctions.RAND:    ///  63 RAND 0 ...0 V  Vtype
                    return 0;

                case XLFunctions.DOLLAR:   ///   3 DOLLAR 1,2 ...1 or 2 V Rtype
                case XLFunctions.ROUND:    /// 027 ROUND 2 ...2 V Vtype
                case XLFunctions.LOOKUP:   /// 028 LOOKUP 2,3 ...2 or 3 R Rtype
                case XLFunctions.REPT:     /// 031 REPT 2 ...2 V Vtype
                case XLFunctions.MOD:      /// 039 MOD 2 ...2 V Vtype
                case XLFunctions.TEXT:     /// 048 TEXT 2 ...2 V Vtype
                case XLFunctions.WEEKDAY:   /// 070 WEEKDAY 2,3 ...2 or 3 V Vtype
                case XLFunctions.EXACT:    /// 078 EXACT 2 ...2 V Vtype
                                      case XLFunctions.CELL:     /// 125 CELL 1,2 ...1 or 2 V Vtype
                case XLFunctions.ROUNDUP:  /// 212 ROUNDUP 2 2 V Vtype
                case XLFunctions.ROUNDDOWN: /// 213 ROUNDDOWN 2 2 V Vtype
                case XLFunctions.CHIDIST:   /// 260 CHIDIST 2 2 V Vtype
                case XLFunctions.CHIINV:    /// 261 CHIINV 2 2 V Vtype
                case XLFunctions.COMBIN:    /// 276 COMBIN 2 2 V Vtype
                case XLFunctions.FLOOR:     /// 285 FLOOR 2 2 V Vtype
                case XLFunctions.CEILING:   /// 288 CEILING 2 2 V Vtype
                case XLFunctions.PERMUT:    /// 299 PERMUT 2 2 V Vtype
                case XLFunctions.SLOPE:     /// 335 SLOPE 2 2 V Vtype
                case XLFunctions.TINV:      /// 332 TINV 2 2 V Vtype
                case XLFunctions.POWER:     /// 337 POWER 2 2 V Vtype
                case XLFunctions.COUNTIF:   /// 346 COUNTIF 2 2 V Vtype
                case XLFunctions.ATAN2:      /// 097 ATAN2 2 2 V Vtype
                case XLFunctions.MMULT:      /// 165 MMULT 2 2 V Vtype
                case XLFunctions.SUMXMY2:    /// 303 SUMXMY2 2 2 V Vtype
                case XLFunctions.SUMX2MY2:   /// 304 SUMX2MY2 2 2 V Vtype
                case XLFunctions.SUMX2PY2:   /// 305 SUMX2PY2 2 2 V Vtype
                case XLFunctions.CHITEST:    /// 306 CHITEST 2 2 V Vtype
                case XLFunctions.CORREL:     /// 307 CORREL 2 2 V Vtype
                case XLFunctions.COVAR:      /// 308 COVAR 2 2 V Vtype
                case XLFunctions.FTEST:      /// 310 FTEST 2 2 V Vtype
                case XLFunctions.INTERCEPT:  /// 311 INTERCEPT 2 2 V Vtype
                case XLFunctions.PEARSON:    /// 312 PEARSON 2 2 V Vtype
                case XLFunctions.RSQ:        /// 313 RSQ 2 2 V Vtype
                case XLFunctions.STEYX:      /// 314 STEYX 2 2 V Vtype
                case XLFunctions.LARGE:      /// 325 LARGE 2 2 V Vtype
                case XLFunctions.SMALL:      /// 326 SMALL 2 2 V Vtype
                case XLFunctions.QUARTILE:   /// 327 QUARTILE 2 2 V Vtype
                case XLFunctions.PERCENTILE: /// 328 PERCENTILE 2 2 V Vtype
                case XLFunctions.TRIMMEAN:   /// 331 TRIMMEAN 2 2 V Vtype
                case XLFunctions.FREQUENCY:  /// 252 FREQUENCY 2 2 A Atype
                case XLFunctions.NUMBERSTRING: /// 353 NUMBERSTRING 2 2 V Vtype
                    return 2;

                case XLFunctions.HYPERLINK: /// 359 HYPERLINK 1,2 ...1 or 2 V Vtype
                    return 2;

                case XLFunctions.INDEX:      /// 029 INDEX 2,3,4 ...2, 3 or 4 R Rtype
                case XLFunctions.MID:     /// 031 MID 3 ...3 V Vtype
                                     /// Conflicting: page 315 says 2 args, function list at end says 3 args
                case XLFunctions.DCOUNT:   /// 042 DCOUNT 3 ...3 V Vtype
                case XLFunctions.DSUM:     /// 043 DSUM 3 ...3 V Vtype
                case XLFunctions.DAVERAGE:  /// 042 DAVERAGE 3 ...3 V Vtype
                case XLFunctions.DMIN:     /// 042 DMIN 3 ...3 V Vtype
                case XLFunctions.DMAX:     /// 042 DMAX 3 ...3 V Vtype
                case XLFunctions.DSTDEV:   /// 042 DSTDEV 3 ...3 V Vtype
                case XLFunctions.DVAR:     /// 042 DVAR 3 ...3 V Vtype
                case XLFunctions.MATCH:    /// 064 MATCH 3 ...3 V Vtype
                case XLFunctions.DATE:     /// 065 DATE 3 ...3 V Vtype
                case XLFunctions.TIME:     /// 066 TIME 3 ...3 V Vtype
                case XLFunctions.SLN:      /// 142 SLN 3 ...3 V Vtype
                case XLFunctions.DPRODUCT:  /// 189 DPRODUCT 3 ...3 V Vtype
                case XLFunctions.SEARCHB:   /// 206 SEARCHB 2,3 ...2 or 3 V Vtype
                case XLFunctions.MIDB:     /// 241 MIDB 3 ...3 V Vtype
                case XLFunctions.CONFIDENCE: /// 257 CONFIDENCE 3 ...3 V Vtype
                case XLFunctions.CRITBINOM:  /// 273 CRITBINOM 3 ...3 V Vtype
                case XLFunctions.EXPONDIST:  /// 280 EXPONDIST 3 ...3 V Vtype
                case XLFunctions.FDIST:      /// 281 FDIST 3 ...3 V Vtype
                case XLFunctions.FINV:       /// 2828 FINV 3 ...3 V Vtype
                case XLFunctions.GAMMAINV:   /// 286 GAMMAINV 3 ...3 V Vtype
                case XLFunctions.LOGNORMDIST: /// 202 LOGNORMDIST 3 ...3 V Vtype
                case XLFunctions.LOGINV:      /// 291 LOGINV 3 ...3 V Vtype
                case XLFunctions.NEGBINOMDIST: /// 292 NEGBINOMDIST 3 ...3 V Vtype
                case XLFunctions.NORMINV:     /// 295 NORMINV 3 ...3 V Vtype
                case XLFunctions.STANDARDIZE: /// 297 STANDARDIZE 3 ...3 V Vtype
                case XLFunctions.POISSON:     /// 300 POISSON 3 ...3 V Vtype
                case XLFunctions.TDIST:       /// 301 TDIST 3 ...3 V Vtype
                case XLFunctions.DSTDEVP:    /// 195 DSTDEVP 3 3 V Vtype
                case XLFunctions.DVARP:      /// 196 DVARP 3 3 V Vtype
                case XLFunctions.DCOUNTA:    /// 199 DCOUNTA 3 3 V Vtype
                case XLFunctions.FORECAST:   /// 309 FORECAST 3 3 V Vtype
                case XLFunctions.MIRR:       /// 061 MIRR 3 3 V Vtype
                case XLFunctions.DGET:       /// 235 DGET 3 3 V Vtype
                case XLFunctions.DATEDIF:    /// 351 DATEDIF 3 3 V Vtype
                    return 3;

                case XLFunctions.BINOMDIST:   /// 007 BINOMDIST 4 ...4 V Vtype
                case XLFunctions.GAMMADIST:   /// 190 GAMMADIST 4 ...4 V Vtype
                case XLFunctions.HYPGEOMDIST:  /// 197 HYPGEOMDIST 4 ...4 V Vtype
                case XLFunctions.NORMDIST:    /// 297 NORMDIST 4 ...4 V Vtype
                case XLFunctions.WEIBULL:     /// 302 WEIBULL 4 ...4 V Vtype
                case XLFunctions.SYD:      /// 143 SYD 4 ...4 V Vtype
                case XLFunctions.TTEST:      /// 316 TTEST 4 4 V Vtype
                case XLFunctions.ISPMT:      /// 350 ISPMT 4 4 V Vtype
                case XLFunctions.REPLACE:        ///  06 REPLACE 4 ...4 V Vtype   
            case XLFunctions.REPLACEB:      /// 119 REPLACEB 4 ...4 V Vtype
                    return 4;
            }

            return 1;
        }

        public static FormulaBase ReadFormula(byte[] data, int offset)
        {
            XLFormulas formulaType = (XLFormulas)data[offset];

            switch (formulaType)
            {
                case XLFormulas.Add:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType," + ");
                case XLFormulas.Area1:   ///   0 Area ? ?
                case XLFormulas.AreaV1:    ///        0 AreaV ? ?
                case XLFormulas.Area2:     ///   0 Area ? ?
                case XLFormulas.AreaV2:    ///        0 AreaV ? ?
                case XLFormulas.Area3:     ///   0 Area ? ?
                case XLFormulas.AreaV3:    ///        0 AreaV ? ?
                    return new FormulaArea(data, offset + 1, formulaType);
                case XLFormulas.Area3D1:  ///   0 Area3D ? ?
                case XLFormulas.Area3D2:   ///   0 Area3D ? ?
                    return new FormulaArea3D(data, offset + 1, formulaType);
                case XLFormulas.Attribute:
                    return new FormulaAttribute(data,offset+1);
                case XLFormulas.Bool:
                    return new FormulaBooleanValue(data,offset+1);
                case XLFormulas.Concat:
                    return new FormulaBinaryOperator(data,offset+1,formulaType," & "); //Concat.
                case XLFormulas.Divide:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " / ");
                case XLFormulas.Double:
                    return new FormulaDoubleValue(data,offset + 1);
                case XLFormulas.Equal:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " = ");
                case XLFormulas.Expr:
                    return new FormulaExpr(data, offset + 1);
                case XLFormulas.Function1:  ///   0 Func
                case XLFormulas.FunctionVar1:   ///        0 FuncVar
                case XLFormulas.Function2:  ///   0 Func
                case XLFormulas.FunctionVar2:   ///        0 FuncVar
                case XLFormulas.Function3:  ///   0 Func
                case XLFormulas.FunctionVar3:   ///        0 FuncVar
                    return new FormulaVariableArgs(data, offset + 1, formulaType);
                case XLFormulas.GreaterEqual:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " >= ");
                case XLFormulas.GreaterThan:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " > ");
                case XLFormulas.Integer:
                    return new FormulaIntegerValue(data, offset + 1);
                case XLFormulas.LessEqual:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " <= ");
                case XLFormulas.LessThan:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " < ");
                case XLFormulas.MemFunction1:   ///   0 Mem
                case XLFormulas.MemFunction2:   ///   0 Mem
                case XLFormulas.MemFunction3:   ///   0 Mem
                    return new FormulaMemFunction(data, offset + 1,formulaType);
                case XLFormulas.MissingArg:
                    return new FormulaMissingArg(data, offset + 1);
                case XLFormulas.Multiply:  ///   0 Mul   I2             V Vtype
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " * ");
                case XLFormulas.Name1:      ///   0 Name ? ?
                case XLFormulas.Name2:      ///   0 Name ? ?
                    return new FormulaName(data, offset + 1, formulaType);
                case XLFormulas.NamedRange1:   ///   0 Name ? ?
                case XLFormulas.NamedRange2:   ///   0 Name ? ?
                case XLFormulas.NamedRange3:   ///   0 Name ? ?
                    return new FormulaNamedRange(data, offset + 1, formulaType);
                case XLFormulas.NotEqual:  ///   0 NE   I2             V Vtype
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " <> ");
                case XLFormulas.Parenthesis:    ///   0 Paren ? ?
                    return new FormulaBrackets(data, offset + 1); //  Paren. Ignored in BIFF8
                case XLFormulas.Percent:
                    return new FormulaPercent(data, offset + 1);
                case XLFormulas.Power:     ///   0 Power I2             V Vtype
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " ^ ");
                case XLFormulas.Ref1:  ///   0 Ref ? Vtype
                case XLFormulas.Ref2:   ///        0 RefN ? Vtype
                case XLFormulas.Ref3:   ///        0 RefV ? Vtype
                    return new FormulaRef(data, offset + 1, formulaType);
                case XLFormulas.Ref3D1:    ///   0 Ref3D ? ? Vtype
                case XLFormulas.Ref3D2:     ///        0 Ref3DN ? ? Vtype
                case XLFormulas.Ref3D3:     ///        0 Ref3DV ? ? Vtype
                    return new FormulaRef3D(data, offset + 1, formulaType);

                case XLFormulas.RefError1:    ///   0 RefErr ? ? Vtype
                case XLFormulas.RefError2:  ///        0 RefErrN ? ? Vtype
                case XLFormulas.RefError3:  ///        0 RefErrV ? ? Vtype
                    return new FormulaReferenceError(data, offset + 1, formulaType);
                case XLFormulas.RefV1:
                case XLFormulas.RefV2:
                case XLFormulas.RefV3:
                    return new FormulaRefV(data, offset + 1, formulaType);
                case XLFormulas.String:
                    return new FormulaStringValue(data, offset + 1);
                case XLFormulas.Subtract:
                    return new FormulaBinaryOperator(data, offset + 1, formulaType, " - ");
                case XLFormulas.UnaryMinus: ///   0 UMinus  ? I2            V Vtype
                    return new FormulaUnaryOperator(data, offset + 1, formulaType, " -");
                case XLFormulas.UnaryPlus:    ///   0 UPlus I2             V Vtype
                    return new FormulaUnaryOperator(data, offset + 1, formulaType, " +");
                default:
                    return new FormulaUnsupported(formulaType);
            }
        }
    }
}
