/*
 * Turns one tab-separated text line into a LineaAC and checks it against format rules and
 * reference lists. Every problem is added to ErroresValidacion as an ErrorValidacion, rather than
 * stopping at the first one. ParsearTXTyValidar first runs ParseLineaTXT, which splits the line
 * and converts its fields, and then ValidarLíneaACParseada, which runs the annotation check and
 * one rule method per field. Most field rules branch on the Depositario code, so a field can be
 * required for some codes and must be empty for others. The four reference lists must be filled
 * before any validation, and ErroresValidacion is never cleared here, so it keeps growing across
 * calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.ComponentModel.DataAnnotations;

namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase controladora que se encarga de parsear y validar la información de la Custodia de Participantes.
    /// </summary>
    public abstract class CntrlValidacionesAC
    {
        
        #region Atributos

        /// <summary>
        /// A line must split into exactly this many tab-separated fields. Index 0 to 9 are text, 10
        /// to 12 are decimals and 13 is the instrument state.
        /// </summary>
        private const int NUM_COLUMNAS_ANEXO45 = 14;

        /// <summary>
        /// Reference lists of allowed codes. They must be assigned before validating, because the
        /// rule methods call Exists or LINQ on them directly.
        /// </summary>
        public List<Depositario> ListaDepositariosVálidos;
        public List<TipoIdentificacionSinpe> ListaTipoIdentificacionVálidos;
        public List<EstadoInstrumento> ListaEstadosInstrumentosVálidos;
        public List<TipoCliente> ListaTipoClienteVálidos;

        #endregion

        #region Propiedades

        /// <summary>
        /// Lista de errores de validación.
        /// </summary>
        public List<ErrorValidacion> ErroresValidacion { get; set; }

        #endregion

        #region Constructores

        /// <summary>
        /// Constructor.
        /// </summary>
        public CntrlValidacionesAC()
        {
            // Starts empty so the rule methods can add to the list without a null check.
            // ParseLineaTXT still recreates it if a caller has set the property to null.
            ErroresValidacion = new List<ErrorValidacion>();
        }

        #endregion

        #region Métodos de Validación

        /// <summary>
        /// Método que recibe una Línea en texto, la parsea y la valida.
        /// </summary>
        /// <param name="pLinea"></param>
        /// <param name="pLineaStr"></param>
        /// <param name="pNumLinea"></param>
        /// <returns></returns>
        public bool ParsearTXTyValidar(ref LineaAC pLinea, string pLineaStr, long pNumLinea)
        {
            // Parsing must come first, because it builds the LineaAC that validation reads. If
            // parsing fails on an empty line or a wrong column count, pLinea becomes null and
            // validation just returns false without adding errors. A numeric parse failure still
            // leaves a line object, so its field rules also run.
            bool parsearOk = ParseLineaTXT(ref pLinea, pLineaStr, pNumLinea);
            bool validarOk = ValidarLíneaACParseada(pLinea);

            // Both results are held in variables before the && so the validation step always runs,
            // even when parsing already failed.
            return parsearOk && validarOk;
        }

        /// <summary>
        /// Método para validar una Línea de Asiento de Custodia que ya fue parseada.
        /// </summary>
        /// <param name="pLinea"></param>
        /// <returns></returns>
        public bool ValidarLíneaACParseada(LineaAC pLinea)
        {
            // Uses the non-short-circuit & so every rule runs and records its own error, even
            // after an earlier one has failed. A line with a bad Depositario and a bad ISIN
            // therefore reports both problems.
            if (pLinea != null)
                return ValidarAnotacionesXLinea(pLinea) & ValidarDepositario(pLinea) & ValidarRazonSocialDepositario(pLinea) & ValidarCuentaValorCliente(pLinea) &
                       ValidarCuentaInternaCliente(pLinea) & ValidarTipoIdentificacion(pLinea) & ValidarNumeroIdentificacion(pLinea) & ValidarNombreCliente(pLinea) &
                       ValidarTipoCliente(pLinea) & ValidarIsin(pLinea) & ValidarRazonSocialEmisor(pLinea) & ValidarPrecioPromedioLiq(pLinea) &
                       ValidarValorFacial(pLinea) & ValidarValorContable(pLinea) & ValidarEstadoInstrumento(pLinea);

            return false;
        }


        /// <summary>
        /// Método que ejecuta las validaciones definidas en las anotaciones de los atributos de la clase.
        /// </summary>
        /// <param name="pLinea"></param>
        /// <returns></returns>
        protected virtual bool ValidarAnotacionesXLinea(LineaAC pLinea)
        {
            // Validates the attributes declared on LineaAC, such as Required and StringLength.
            // Passing true as the last argument makes TryValidateObject check every property
            // attribute, not only Required ones.
            var lValidationContext = new ValidationContext(pLinea, serviceProvider: null, items: null);
            var lValidationResults = new List<ValidationResult>();
            var lIsValid = Validator.TryValidateObject(pLinea, lValidationContext, lValidationResults, true);
            if (!lIsValid)
            {
                foreach (var lResult in lValidationResults)
                {
                    // Each attribute failure becomes a separate error tagged with the line's
                    // asiento and line numbers. The message is the formatted ErrorMessage from the
                    // attribute.
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, lResult.ErrorMessage));
                }
            }
            return lIsValid;
        }

        /// <summary>
        /// The match is exact and case-sensitive. ParseLineaTXT upper-cases the field, so the
        /// reference codes must also be upper case to match.
        /// </summary>
        protected bool ValidarDepositario(LineaAC pLinea)
        {
            if (ListaDepositariosVálidos.Exists(x => x.CoDepositario == pLinea.Depositario))
                return true;

            ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Depositario o Custodio '" + pLinea.Depositario + "' no es un código válido."));

            return false;
        }

        protected bool ValidarRazonSocialDepositario(LineaAC pLinea)
        {
            bool isOk = true;
            // Only the CIN code makes this name mandatory. For every other code the field may be
            // empty or filled.
            if (pLinea.Depositario == "CIN" && string.IsNullOrEmpty(pLinea.RazónSocialDepositario))
            {
                ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "La Razón Social del Depositario o Custodio es obligatoria si el custodio es internacional."));
                isOk = false;
            }
            
            return isOk;
        }


        protected bool ValidarCuentaValorCliente(LineaAC pLinea)
        {
            // For CEL, CEI and CEP the account must be exactly 15 ASCII digits, with nothing else.
            // For example, "001234567890123" passes, while "00123-4567890123" and "1.23457E+14"
            // fail.
            if (pLinea.Depositario == "CEL" || pLinea.Depositario == "CEI" || pLinea.Depositario == "CEP") // 15 caracteres sin guiones 
            {
                if (ValidarExpRegular(@"^[0-9]{15}$", pLinea.CuentaValores))
                    return true;

                // This check is only used to choose a more specific message. Either way the
                // account has already failed the 15-digit rule.
                if (EsNotacionCientifica(pLinea.CuentaValores))
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "La Cuenta de Valores del Cliente (" + pLinea.CuentaValores + ") está expresada en Notación Científica."));
                else
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "La Cuenta de Valores del Cliente debe ser de 15 dígitos sin guiones con la estructura de Patron Clear o SINPE si el Depositario es CEL, CEI o CEP."));

                return false;
            }
            else
            {
                // Other depositario codes have no account format, so only scientific notation is
                // rejected for them.
                if (EsNotacionCientifica(pLinea.CuentaValores))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "La Cuenta de Valores del Cliente (" + pLinea.CuentaValores + ") está expresada en Notación Científica."));
                    return false;
                }

                return true;
            }          
        }

        protected bool ValidarCuentaInternaCliente(LineaAC pLinea)
        {
            // The only check on the internal account here. Its length and presence are covered by
            // the annotations on LineaAC.
            if (EsNotacionCientifica(pLinea.CuentaInterna))
            {
                ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "La Cuenta de Interna del Cliente (" + pLinea.CuentaInterna + ") está expresada en Notación Científica."));
                return false;
            }

            return true;
        }

        protected bool ValidarTipoIdentificacion(LineaAC pLinea)
        {
            // The else branch takes every code other than CIN and BOV, including codes that
            // ValidarDepositario rejects. For those codes the field must be empty.
            if (pLinea.Depositario == "CIN" || pLinea.Depositario == "BOV")
            {
                if (string.IsNullOrEmpty(pLinea.TipoIdentificación))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Tipo de Identificación es obligatorio si el Depositario es CIN o BOV."));
                    return false;
                }

                // Both sides are trimmed, so padding stored in the reference list or in the field
                // does not cause a mismatch.
                if (!ListaTipoIdentificacionVálidos.Exists(x => x.CoTipoIdentificacion.Trim() == pLinea.TipoIdentificación.Trim()))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Tipo de Identificación '" + pLinea.TipoIdentificación + "' no corresponde a uno de los valores permitidos."));
                    return false;
                }

                return true;
            }
            else // CEL, CEI, CEP
            {
                if (!string.IsNullOrEmpty(pLinea.TipoIdentificación))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Tipo de Identificación no debe indicarse si el Depositario es CEL, CEI o CEP."));
                    return false;
                }

                return true;
            }         
        }

        /// <summary>
        /// Its branches mirror ValidarTipoIdentificacion: the field is required for CIN and BOV and
        /// must be empty for any other code.
        /// </summary>
        public bool ValidarNumeroIdentificacion(LineaAC pLinea)
        {
            if (pLinea.Depositario == "CIN" || pLinea.Depositario == "BOV")
            {
                if (string.IsNullOrEmpty(pLinea.NúmeroIdentificación))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Número de Identificación es obligatorio si el Depositario es CIN o BOV."));
                    return false;
                }

                // Validación según expresión regular incluida en el maestro de tipos de identificaciones SINPE
                TipoIdentificacionSinpe pTipoIdSinpe = (from x in ListaTipoIdentificacionVálidos
                                                        where x.CoTipoIdentificacion.Trim() == pLinea.TipoIdentificación.Trim()
                                                        select x).FirstOrDefault();
                // If the type is not in the list, the format check is skipped and the method
                // returns true. In that case the unknown type is already reported by
                // ValidarTipoIdentificacion.
                if (pTipoIdSinpe != null)
                {
                    // The pattern comes from reference data. Regex.Match succeeds on a match
                    // anywhere in the value, so only a pattern anchored with ^ and $ forces the
                    // whole number to fit.
                    if (!ValidarExpRegular(pTipoIdSinpe.DeExpresionRegular, pLinea.NúmeroIdentificación))
                    {
                        ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Número de Identificación no cumple con el formato para " + pTipoIdSinpe.DePersona + " (" + pTipoIdSinpe.DeFormato + ")."));
                        return false;
                    }
                }

                return true;
            }
            else // CEL, CEI, CEP
            {
                if (!string.IsNullOrEmpty(pLinea.NúmeroIdentificación))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Número de Identificación no debe indicarse si el Depositario es CEL, CEI o CEP."));
                    return false;
                }

                return true;
            }
        }

        protected bool ValidarNombreCliente(LineaAC pLinea)
        {
            if (pLinea.Depositario == "CIN" || pLinea.Depositario == "BOV")
            {
                if (string.IsNullOrEmpty(pLinea.NombreCliente))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Nombre de Cliente es obligatorio si el Depositario es CIN o BOV."));
                    return false;
                }

                return true;
            }
            else // CEL, CEI, CEP
            {
                if (!string.IsNullOrEmpty(pLinea.NombreCliente))
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Nombre de Cliente no debe indicarse si el Depositario es CEL, CEI o CEP."));
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// Método que valida el Tipo de Cliente de una línea de Asiento de Custodia.
        /// </summary>
        /// <param name="pLinea"></param>
        /// <returns></returns>
        protected bool ValidarTipoCliente(LineaAC pLinea)
        {
            bool isOk = true;

            // The client type is required for CIN and CEI and must be empty for every other code.
            // When it is given for CIN or CEI, it must exactly match a reference code.
            if (string.IsNullOrEmpty(pLinea.TipoCliente))
            {
                if (pLinea.Depositario == "CIN" || pLinea.Depositario == "CEI")
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Tipo de Cliente es obligatorio si el Depositario es CIN o CEI."));
                    isOk = false;
                }
            }
            else
            {
                if (pLinea.Depositario != "CIN" && pLinea.Depositario != "CEI")
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Tipo de Cliente debe ser vacío si el Depositario no es CIN ni CEI."));
                    isOk = false;
                }
                else
                {
                    if (!ListaTipoClienteVálidos.Exists(x => x.CoTipoCliente == pLinea.TipoCliente))
                    {
                        ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Tipo de Cliente '" + pLinea.TipoCliente + "' no es un valor válido."));
                        isOk = false;
                    }
                }
            }

            return isOk;
        }

        protected bool ValidarIsin(LineaAC pLinea)
        {
            bool isOk = true;

            if (string.IsNullOrEmpty(pLinea.Isin))
            {
                // For BOV an empty ISIN is accepted, as the inline comment explains. Every other
                // code, including unknown ones, gets the "required" error.
                if (pLinea.Depositario != "BOV") // Si el Depositario es BOV se puede dejar en blanco el ISIN, porque CEVALDOM se lo asigna.
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Código ISIN es obligatorio si el Depositario es CEL, CEI, CEP o CIN."));
                    isOk = false;
                }
            }
            else // Validaciones si no es nulo o está vacío
            {
                // Length is checked before the BOV rule. So a BOV line with a 5-character ISIN
                // gets the length error, not the "must be blank" error.
                if (pLinea.Isin.Length == 12)
                {
                    if (pLinea.Depositario == "BOV")
                    {
                        ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Código ISIN debe dejarse en blanco si el Depositario es BOV."));
                        isOk = false;
                    }
                    else // Validaciones con el formato del ISIN si se indicó
                    {
                        // This only rejects the listed punctuation characters. It does not check
                        // the ISIN structure or its check digit.
                        if (IsinTieneCaracteresInválidos(pLinea.Isin))
                        {
                            ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Código ISIN (" + pLinea.Isin + ") tiene caracteres inválidos."));
                            isOk = false;
                        }
                    }
                }
                else
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Código ISIN (" + pLinea.Isin + ") debe ser de 12 caracteres."));
                    isOk = false;
                }
            }
            return isOk;
        }

        protected bool ValidarRazonSocialEmisor(LineaAC pLinea)
        {
            // The issuer name is required only for CIN and BOV. A filled value is always accepted
            // here, and its length is checked by the annotations.
            if (string.IsNullOrEmpty(pLinea.RazónSocialEmisor))
            {
                if (pLinea.Depositario == "CIN" || pLinea.Depositario == "BOV")
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "La Razón Social del Emisor es obligatoria si el Depositario es CIN o BOV."));
                    return false;
                }
                else
                    return true;
            }

            return true;
        }

        protected bool ValidarPrecioPromedioLiq(LineaAC pLinea)
        {            
            // Null means the column was empty. It also stays null when ParseLineaTXT could not
            // parse the value, so a non-BOV line with a non-numeric price gets both the parse
            // error and this one.
            if (pLinea.PrecioPromLiquidacion == null)
            {
                if (pLinea.Depositario != "BOV") // Si el depositario es BOV, entonces se puede dejar el campo vacío, porque CEVALDOM se lo asigna
                {
                    ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Precio Promedio de Liquidación es obligatorio excepto si el Depositario es BOV."));
                    return false;
                }
                else
                    return true;
            }

            // Zero is allowed; only negative prices fail.
            if (pLinea.PrecioPromLiquidacion < 0)
            {
                ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Precio Promedio de Liquidación (" + pLinea.PrecioPromLiquidacion + ") debe ser mayor o igual que cero."));
                return false; 
            }

            return true;
        }

        protected bool ValidarValorFacial(LineaAC pLinea)
        {
            // When parsing failed, the value keeps its default of 0 and passes this check. That
            // failure is already reported by ParseLineaTXT.
            if (pLinea.ValorFacial < 0)
            {
                ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Valor Facial (" + pLinea.ValorFacial + ") debe ser mayor o igual que cero."));
                return false;
            }
            return true;
        }
 
        protected bool ValidarValorContable(LineaAC pLinea)
        {
            if (pLinea.ValorContable < 0)
            {
                ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Valor Contable (" + pLinea.ValorContable + ") debe ser mayor o igual que cero."));
                return false;
            }
            return true;
        }

        protected bool ValidarEstadoInstrumento(LineaAC pLinea)
        {
            if (ListaEstadosInstrumentosVálidos.Exists(x => x.CoEstadoInstrumento == pLinea.EstadoInstrumento))
                return true;

            ErroresValidacion.Add(new ErrorValidacion(pLinea.NuAsiento, pLinea.NuLinea, "El Estado del Instrumento '" + pLinea.EstadoInstrumento + "' no es un valor válido."));

            return false;
        }

        protected bool ValidarExpRegular(string patron, string valor)
        {
            // The pattern is not anchored here, so whether the whole value must match depends on
            // the pattern the caller passes.
            return Regex.Match(valor, patron).Success;
        }

        protected bool EsNotacionCientifica(string pValor)
        {
            // Looks for an "E" together with a decimal separator, so "1.23E+14" or "1,23E+14"
            // count as scientific notation, while "ABE123" does not. ParseLineaTXT upper-cases
            // fields, so a lowercase "e" from the file is also caught.
            return pValor != null && pValor.Contains("E") && (pValor.Contains(".") || pValor.Contains(","));
        }

        #endregion

        #region Métodos de Manipulación de archivos de Texto

        /// <summary>
        /// Método que parsea una línea de Texto al objeto LineaAC.
        /// </summary>
        /// <param name="pLinea"></param>
        /// <returns></returns>
        protected bool ParseLineaTXT(ref LineaAC pLineaAC, string pLinea, long pNumLinea, long pNuAsiento = -1)
        {
            // pNuAsiento defaults to -1, and ParsearTXTyValidar does not pass it. So both the new
            // line and any parse errors carry -1 as their asiento number in that path.
            bool isOk = true;

            if (ErroresValidacion == null)
                ErroresValidacion = new List<ErrorValidacion>();

            if (!String.IsNullOrEmpty(pLinea))
            {
                // Splits only on tabs, so a trailing tab adds an empty extra field. Fourteen
                // values followed by a tab give 15 fields and fail the column count.
                string[] valoresL = pLinea.Split(new char[] { '\t' });
                if (valoresL.Count() == NUM_COLUMNAS_ANEXO45)
                {
                    // Replaces the caller's reference with a new object, so any LineaAC passed in
                    // is discarded, not filled in.
                    pLineaAC = new LineaAC(pNumLinea, pNuAsiento);
                    // Every text field is trimmed and upper-cased. The code comparisons in the
                    // rule methods depend on this upper-case form.
                    pLineaAC.Depositario = valoresL[0].Trim().ToUpper();
                    pLineaAC.RazónSocialDepositario = valoresL[1].Trim().ToUpper();
                    pLineaAC.CuentaValores = valoresL[2].Trim().ToUpper();
                    pLineaAC.CuentaInterna = valoresL[3].Trim().ToUpper();
                    pLineaAC.TipoIdentificación = valoresL[4].Trim().ToUpper();
                    pLineaAC.NúmeroIdentificación = valoresL[5].Trim().ToUpper();
                    pLineaAC.NombreCliente = valoresL[6].Trim().ToUpper();
                    pLineaAC.TipoCliente = valoresL[7].Trim().ToUpper();
                    pLineaAC.Isin = valoresL[8].Trim().ToUpper();
                    pLineaAC.RazónSocialEmisor = valoresL[9].Trim().ToUpper();
                    pLineaAC.EstadoInstrumento = valoresL[13].Trim().ToUpper();

                    // Parseos acumulativos de campos numéricos con decimales

                    string lcValor = valoresL[10].Trim().ToUpper();
                    // The three decimal columns are parsed one after another, and each failure
                    // adds its own error instead of returning early, so a line can report several
                    // bad numbers. decimal.TryParse uses the current culture, so the accepted
                    // decimal separator depends on it.
                    decimal lnPrecio = 0;
                    if (!string.IsNullOrEmpty(lcValor))
                    {
                        if (decimal.TryParse(lcValor, out lnPrecio))
                            pLineaAC.PrecioPromLiquidacion = lnPrecio;
                        else
                        {
                            // This error is tagged with pNuAsiento, the parameter, not with a
                            // number taken from the line itself.
                            ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "El Precio de Liquidación (" + lcValor + ") no es un valor numérico válido."));
                            isOk = false;
                        }
                    }
                    else
                        pLineaAC.PrecioPromLiquidacion = null;

                    // The price column is optional, but the face value and book value columns are
                    // mandatory. An empty value there is a parse error.
                    lnPrecio = 0;
                    lcValor = valoresL[11].Trim().ToUpper();
                    if (!String.IsNullOrEmpty(lcValor))
                    { 
                        if (decimal.TryParse(lcValor, out lnPrecio))
                            pLineaAC.ValorFacial = lnPrecio;
                        else
                        {
                            ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "El Valor Facial (" + lcValor + ") no es un valor numérico válido."));
                            isOk = false;
                        }
                    }
                    else
                    {
                        ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "El Valor Facial no puede ser nulo o vacío."));
                        isOk = false;
                    }

                    lnPrecio = 0;
                    lcValor = valoresL[12].Trim().ToUpper();
                    if (!String.IsNullOrEmpty(lcValor))
                    {
                        if (decimal.TryParse(lcValor, out lnPrecio))
                            pLineaAC.ValorContable = lnPrecio;
                        else
                        {
                            ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "El Valor Contable (" + lcValor + ") no es un valor numérico válido."));
                            isOk = false;
                        }
                    }
                    else
                    {
                        ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "El Valor Contable no puede ser nulo o vacío."));
                        isOk = false;
                    }
                }
                else
                {
                    // On a wrong column count the reference is set to null, so the caller cannot
                    // keep a stale object. For example, two fields give the message that the line
                    // has 2 columns but must have 14.
                    pLineaAC = null;
                    ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "La línea presenta " + valoresL.Count().ToString() + " columnas pero debe tener " + NUM_COLUMNAS_ANEXO45.ToString() + " columnas."));
                    isOk = false;
                }
            }
            else
            {
                // A null or empty line gets this error. A line of only spaces is not empty, so it
                // fails the column count instead.
                pLineaAC = null;
                ErroresValidacion.Add(new ErrorValidacion(pNuAsiento, pNumLinea, "La línea está vacía."));
                isOk = false;
            }
                
            return isOk;
        }
        #endregion

        #region Métodos auxiliares

        /// <summary>
        /// Método que valida si un Código ISIN tiene caracteres inválidos.
        /// </summary>
        /// <param name="pCoIsin"></param>
        /// <returns></returns>
        protected bool IsinTieneCaracteresInválidos(string pCoIsin)
        {
            // Trimming lets surrounding spaces pass, but a space inside the code is still rejected
            // by the list below.
            pCoIsin = pCoIsin.Trim();

            if (pCoIsin.Contains("$") || pCoIsin.Contains("-") || pCoIsin.Contains("_") ||
                pCoIsin.Contains("*") || pCoIsin.Contains("+") || pCoIsin.Contains("#") ||
                pCoIsin.Contains("@") || pCoIsin.Contains("%") || pCoIsin.Contains("(") || pCoIsin.Contains(")") ||
                pCoIsin.Contains(".") || pCoIsin.Contains(",") || pCoIsin.Contains(" ") || pCoIsin.Contains("&") ||
                pCoIsin.Contains("/") || pCoIsin.Contains(":") || pCoIsin.Contains(";") || pCoIsin.Contains("!") || pCoIsin.Contains("?"))
                return true;

            // Any character not listed, including letters, digits and other symbols such as
            // apostrophes or accented letters, counts as valid.
            return false;
        }

        #endregion
    }
}
