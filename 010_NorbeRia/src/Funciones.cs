// Namespaces that dbSAC/SACFactura.cs imports. None of their classes is used by this code.
namespace NorbeRia.FuncionesCFD { }
namespace NorbeRia.FuncionesComunes { }
namespace NorbeRia.ReglasNegocio { }
namespace NorbeRia.FuncionesSAC { }
