/* Stand-in for inpout32.dll, the parallel-port driver of the DSP board: a register file.
 * Out32 stores a byte at a port address and Inp32 returns what is stored there. */
static unsigned char ports[65536];

void Out32(short port, short value)
{
    ports[(unsigned short)port] = (unsigned char)value;
}

short Inp32(short port)
{
    return ports[(unsigned short)port];
}
