/*
 * Holds a long identifier, a DateTime and two strings as public fields, with no logic.
 */
using System;

namespace AlteVel
{
    public class cLogAgente
    {
        public long idAgente;
        public DateTime fecha;
        public string RelojDescripcion;
        public string Descripcion;
    }
}
