' Tests of the first commit's code, as the program joins it.
